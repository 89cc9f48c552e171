Imports System.Text.RegularExpressions
Imports ChilkatDotNet2
Imports System.Text

Partial Public Class WikimediaUtils
#Region "Parsers & more"
    ''' <summary>
    ''' Converts French wiki entry markup to display HTML through a fixed chain of Regex.Replace
    ''' calls. Each call rescans the whole string produced by the call before it, so the order of
    ''' the lines decides which pattern reaches a template first. Once a template is replaced, no
    ''' later pattern can see it. An empty text comes back empty, and a null text makes the first
    ''' Regex.Replace throw ArgumentNullException.
    ''' </summary>
    Private Shared Function frenchParser(ByVal text As String, ByVal term As String, targetLocale As Utils.Locale, ByVal project As WikimediaProjectsEnum) As String
        ' Strings are immutable, so each Replace below returns a new string and the caller's text
        ' is never altered.
        Dim entryPoint As String = text
        ' Set to Nothing here and given its delegate only just before the japonais step, so it is
        ' never invoked while still empty. Being local, each call of the parser builds its own
        ' delegate.
        Dim nihongoEvaluator As MatchEvaluator = Nothing
        ' AddressOf binds the shared _translationTableTemplateEvaluator. Regex.Replace calls it
        ' once for each {{(}}...{{)}} block, left to right, and puts the string it returns in
        ' place of the whole block, braces included. The block body is available to it as group 3.
        Dim translationTableTemplateEval As MatchEvaluator = New System.Text.RegularExpressions.MatchEvaluator(AddressOf _translationTableTemplateEvaluator)
        ' This runs before every other step, so the evaluator receives the markup between {{(}}
        ' and {{)}} with its inner templates still unconverted. Singleline lets the enclosed block
        ' span several lines. The lazy .*? ends each match at the first {{)}}, so two tables in
        ' one entry are replaced one at a time. The two empty groups put the enclosed text in
        ' group 3, and removing them would renumber it.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "()(){{\(}}(.*?){{\)}}", translationTableTemplateEval, System.Text.RegularExpressions.RegexOptions.Singleline)

        ' The evaluator receives group 1, which is everything between {{japonais| and the first
        ' }}. It turns piped links into link markup first and then splits on |, so
        ' {{japonais|A|B|C}} becomes "A (B, C)" and {{japonais|A}} stays "A".
        nihongoEvaluator = New System.Text.RegularExpressions.MatchEvaluator(AddressOf _nihongoTemplateEvaluator)
        ' There is no Singleline here, so the template must close on the line where it opens. The
        ' lazy capture stops at the first }}, so a template nested inside the parameters ends the
        ' match early.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{japonais\|(.*?)}}", nihongoEvaluator, System.Text.RegularExpressions.RegexOptions.Compiled)

        ' IgnoreCase makes this drop the banner in any letter case. The template is deleted
        ' outright and nothing is left in its place.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{[R|r]ecycler}}", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)

        ' This matches the exact name only: it is case-sensitive and takes no parameters, so
        ' {{internationaliser|...}} is not removed by this line.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{internationaliser}}", "", System.Text.RegularExpressions.RegexOptions.Compiled)

        ' Section templates are matched by prefix plus parameters. [^}]*? accepts anything up to
        ' the closing braces but never a }, so {{-étym-}} and {{-étym-|fr}} both become this
        ' heading, and the match cannot run past the end of the template.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-étym-[^}]*?}}", "<h5 l=4><b>Etymologie</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)

        ' Anagram sections get the same level-five heading wrapper, with its l=4 attribute, as the
        ' etymology section. Every heading line in this chain carries its own copy of that
        ' literal, so a change to the wrapper has to be made on each of them.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-anagr-[^}]*?}}", "<h5 l=4><b>Anagrammes</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)

        ' The section form becomes the bare word "voir". The dashes in this pattern keep it from
        ' touching the {{voir|...}} form handled on the next line.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-voir-[^}]*?}}", "voir", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' $1 is everything up to the first }}, pipes included, so {{voir|a|b}} becomes "voir a|b".
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{voir\|(.*?)}}", "voir $1", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' This is an exact match, so a -réf- template carrying parameters is not converted by this
        ' line.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-réf-}}", "<h5 l=4><b>References</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)

        ' This drops a numbered reference marker together with the whitespace and colon after it,
        ' so "{{RÉF|2}} :" disappears entirely. [\d]* also accepts no digits at all, and in .NET
        ' \d matches any Unicode decimal digit, not only ASCII ones.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{RÉF\|[\d]*}}\s*:", "", System.Text.RegularExpressions.RegexOptions.Compiled)

        ' Unlike the heading lines around it, this section label is inserted as bare text with no
        ' markup, so it runs into whatever follows the template in the entry.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-sino-dico-[^}]*?}}", "sinogrammes", System.Text.RegularExpressions.RegexOptions.Compiled)

        ' The pattern needs a dash on both sides of rimes, so a template named just rimes with no
        ' dashes is not touched by this line.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-rimes-[^}]*?}}", "<h5 l=4><b>Rimes</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)

        ' -loc-nom- is converted here, well before the general -loc- catch-all further down, so it
        ' keeps its own heading instead of becoming the plain word locutions.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-loc-nom-[^}]*?}}", "<h5 l=4><b>Locution nominale</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The bare -nom- pattern further down also fits {{-nom-pr-}}, so this line has to stay
        ' above it. Moved below it, proper-noun sections would be headed Nom commun.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-nom-pr-[^}]*?}}", "<h5 l=4><b>Nom propre</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -prenom- starts with -pre and not with -nom-, so the Nom commun line cannot take it,
        ' whatever the order.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-prenom-[^}]*?}}", "<h5 l=4><b>Prenom</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' This line and the two after it, -nom-sciences- and -nom-verb-, also start with -nom-.
        ' For the same reason they must stay above the bare -nom- line.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-nom-fam-[^}]*?}}", "<h5 l=4><b>Nom de famille</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-nom-sciences-[^}]*?}}", "<h5 l=4><b>Nom scientifique</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-nom-verb-[^}]*?}}", "<h5 l=4><b>Nom verbal</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' When this runs, every more specific -nom- section is already gone, so what remains, such
        ' as {{-nom-|fr}}, becomes Nom commun. The -flex-nom- and -loc-nom- names begin with other
        ' words and never match here.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-nom-[^}]*?}}", "<h5 l=4><b>Nom commun</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -loc-verb- is handled before the general -loc- pattern near the end of the section
        ' block, so it keeps its Locution verbale heading.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-loc-verb-[^}]*?}}", "<h5 l=4><b>Locution verbale</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The next line's {{-verb- prefix would also match this longer name, so this line must
        ' come first. In this order {{-verb-pr-|fr}} gives Pronominal, not Verbe.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-verb-pr-[^}]*?}}", "<h5 l=4><b>Pronominal</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Only -verb- sections with no more specific form reach this line. The -flex-verb- and
        ' -loc-verb- names start with other words and are not matched.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-verb-[^}]*?}}", "<h5 l=4><b>Verbe</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The negative lookahead refuses the six subtypes dem, excl, indef, int, num and pos when
        ' a dash follows them, and leaves those templates for the plain-text -adj- lines further
        ' down. {{-adj-|fr}} becomes the Adjectif heading, while {{-adj-num-|fr}} passes through.
        ' The lookahead keeps them apart, so the order of the lines does not.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-adj-(?!(?:dem|excl|indef|int|num|pos)-)[^}]*?}}", "<h5 l=4><b>Adjectif</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -loc-adj- here and -loc-adv- on the next line both sit above the -loc- catch-all, so
        ' they keep their headings.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-loc-adj-[^}]*?}}", "<h5 l=4><b>Locution adjectivale</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-loc-adv-[^}]*?}}", "<h5 l=4><b>Locution adverbiale</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -adv-pron- also starts with -adv-, so it must run before the Adverbe line. In the other
        ' order {{-adv-pron-}} would come out as Adverbe.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-adv-pron-[^}]*?}}", "<h5 l=4><b>Adverbe pronominal</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' This runs after -adv-pron- has been converted. {{-loc-adv-}} could not be caught here in
        ' any case, because it starts with -loc-.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-adv-[^}]*?}}", "<h5 l=4><b>Adverbe</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Auxiliary sections take the heading wrapper, and any parameters after -aux- are dropped
        ' along with the template.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-aux-[^}]*?}}", "<h5 l=4><b>Auxiliaires</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The shorter -flex-adj- pattern on the next line also matches this name, so this line
        ' must stay above it. Swapped, indefinite forms would read Forme d’adjectif.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-adj-indef-[^}]*?}}", "<h5 l=4><b>Forme d’adjectif indefini</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-adj-[^}]*?}}", "<h5 l=4><b>Forme d’adjectif</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-adv-[^}]*?}}", "<h5 l=4><b>Forme d’adverbe</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The lookahead stops this line at -flex-art-def-, -flex-art-indef- and -flex-art-part-,
        ' so each of those reaches its own line below, whatever order these lines are in.
        ' {{-flex-art-|fr}} still gets Forme d’article.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-art-(?!(?:def|indef|part)-)[^}]*?}}", "<h5 l=4><b>Forme d’article</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Of the section lines that follow, only the -trad- one still produces the heading
        ' wrapper. The indefinite and partitive article forms after this line come out as plain
        ' text.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-art-def-[^}]*?}}", "<h5 l=4><b>Forme d’article defini</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' From here on, the section labels are inserted as plain text without the heading wrapper,
        ' so in the output they run into the surrounding text.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-art-indef-[^}]*?}}", "Formes d’articles indefinis", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Like the indefinite form above, this line is reached only because the -flex-art-
        ' lookahead stepped aside for the part subtype.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-art-part-[^}]*?}}", "Formes d’articles partitifs", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Each -flex- line matches only names that begin with -flex-, so none of them can catch
        ' plain section names such as -conj- or -nom-.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-conj-[^}]*?}}", "Formes de conjonctions", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-interj-[^}]*?}}", "Formes d’interjections", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' These three -flex-loc- names start with -flex-, so the later -loc- catch-all cannot
        ' reach them. Their third words differ, so their order among themselves is free.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-loc-adj-[^}]*?}}", "Formes de locutions adjectivales", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-loc-nom-[^}]*?}}", "Formes de locutions nominales", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-loc-verb-[^}]*?}}", "Formes de locutions verbales", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -flex-nom-fam- here and -flex-nom-pr- on the next line must both stay above the bare
        ' -flex-nom- line, which would otherwise label them Formes de noms.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-nom-fam-[^}]*?}}", "Formes de noms de famille", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-nom-pr-[^}]*?}}", "Formes de noms propres", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' This call passes no RegexOptions, so the pattern is interpreted rather than compiled,
        ' and the match result is the same. It has to stay below the two longer -flex-nom- forms.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-nom-[^}]*?}}", "Formes de noms")
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-prep-[^}]*?}}", "Formes de prepositions", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The four named -flex-pronom- subtypes run first, and the bare -flex-pronom- line after
        ' them takes any that are left. So {{-flex-pronom-dem-}} would come out as Formes de
        ' pronoms.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-pronom-indef-[^}]*?}}", "Formes de pronoms indefinis", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-pronom-int-[^}]*?}}", "Formes de pronoms interrogatifs", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-pronom-pers-[^}]*?}}", "Formes de pronoms personnels", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-pronom-rel-[^}]*?}}", "Formes de pronoms relatifs", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-pronom-[^}]*?}}", "Formes de pronoms", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -flex-suf- is separate from the later -suf- section. That pattern begins {{-suf- and so
        ' cannot match a -flex- name.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-suf-[^}]*?}}", "Formes de suffixes", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-flex-verb-[^}]*?}}", "Formes de verbes", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Pronoun subtypes produce plain lowercase text: {{-pronom-dem-|fr}} gives pronoms
        ' demonstratifs.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-pronom-dem-[^}]*?}}", "pronoms demonstratifs", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-pronom-indef-[^}]*?}}", "pronoms indefinis", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-pronom-int-[^}]*?}}", "pronoms interrogatifs", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-pronom-pos-[^}]*?}}", "pronoms possessifs", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-pronom-pers-[^}]*?}}", "pronoms personnels", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-pronom-rel-[^}]*?}}", "pronoms relatifs", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' This is the catch-all for -pronom- sections left over after the specific pronoun lines
        ' above. It has to stay below them, or it would take their templates first. The
        ' -flex-pronom- forms start with -flex- and are not affected by it.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-pronom-[^}]*?}}", "pronoms indetermines", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -loc-pronom- starts with -loc- and not with -pronom-, so the pronoun catch-all above
        ' never sees it. It must still come before the -loc- catch-all further down.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-loc-pronom-[^}]*?}}", "locutions pronominales", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' {{-art-def-|fr}} gives articles definis. The indefinite and partitive lines that follow
        ' work the same way.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-art-def-[^}]*?}}", "articles definis", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-art-indef-[^}]*?}}", "articles indefinis", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-art-part-[^}]*?}}", "articles partitifs", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Articles use the same catch-all arrangement: the -art-def-, -art-indef- and -art-part-
        ' lines must run before this one. The -flex-art- sections begin with -flex- and never
        ' reach this pattern.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-art-[^}]*?}}", "articles indetermines", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' These six lines handle exactly the adjective subtypes that the Adjectif heading's
        ' lookahead refused, and they produce plain text rather than a heading: {{-adj-dem-|fr}}
        ' becomes adjectifs demonstratifs. A subtype added here but not to that lookahead would be
        ' taken by the Adjectif heading first.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-adj-dem-[^}]*?}}", "adjectifs demonstratifs", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-adj-excl-[^}]*?}}", "adjectifs exclamatifs", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-adj-indef-[^}]*?}}", "adjectifs indefinis", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-adj-int-[^}]*?}}", "adjectifs interrogatifs", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-adj-num-[^}]*?}}", "adjectifs numeraux", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-adj-pos-[^}]*?}}", "adjectifs possessifs", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -loc-conj- is placed above the -loc- catch-all. The -conj- pattern cannot match it,
        ' because the name starts with -loc-.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-loc-conj-[^}]*?}}", "locutions conjonctives", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The bare -conj- line after this one also fits this name, so this line must come first.
        ' Reversed, coordinating conjunctions would read just conjonctions.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-conj-coord-[^}]*?}}", "conjonctions de coordination", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-conj-[^}]*?}}", "conjonctions", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' {{-prep- does not match -pref- or -prenom-, whose fourth letter differs, so this line
        ' leaves those sections alone.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-prep-[^}]*?}}", "prepositions", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-loc-prep-[^}]*?}}", "locutions prepositives", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -interj- here is the section form. The dash-less {{interj...}} usage label is handled
        ' later among the parenthesised labels.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-interj-[^}]*?}}", "interjections", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -loc-interj- also comes before the -loc- catch-all. The -interj- line above cannot take
        ' it, because its name starts with -loc-.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-loc-interj-[^}]*?}}", "locutions interjectives", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-onoma-[^}]*?}}", "onomatopees", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -prov- is the section form. The dash-less {{prov...}} later gives (Proverbial) instead.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-prov-[^}]*?}}", "proverbes", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -loc-post- here and -loc-phr- on the next line are the last specific -loc- forms before
        ' the catch-all.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-loc-post-[^}]*?}}", "locutions postpositives", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-loc-phr-[^}]*?}}", "locutions phrases", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' This takes any -loc- section still left in the text. The -loc- lines above it have
        ' already given their own sections a specific label.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-loc-[^}]*?}}", "locutions", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Each remaining section name here has its own dashed prefix, and none is the start of
        ' another. Their order among themselves therefore does not change the output, and each
        ' becomes a bare capitalised word.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-aff-[^}]*?}}", "Affixe", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-class-[^}]*?}}", "Classificateur", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -cont-, -correlatif- and -copule- share the letters co, but each pattern includes the
        ' dash after the full name, so none takes another's template.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-cont-[^}]*?}}", "Contraction", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-correlatif-[^}]*?}}", "Correlatif", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-copule-[^}]*?}}", "Copule", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-cpt-[^}]*?}}", "Compteur", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Only $ is special in a .NET replacement string, so the typographic apostrophe in this
        ' label is copied as it is.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-erreur-[^}]*?}}", "Erreur d’orthographe", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -inf- is the section form. The dash-less {{inf...}} usage label, with its own lookahead,
        ' is a separate line later.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-inf-[^}]*?}}", "Infixe", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' {{-part- needs the dash right after part, so it does not touch the dash-less {{part...}}
        ' usage label, which becomes (En particulier) later.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-part-[^}]*?}}", "Particule", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-post-[^}]*?}}", "Postposition", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-pref-[^}]*?}}", "Prefixe", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-radical-[^}]*?}}", "Radical", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-suf-[^}]*?}}", "Suffixe", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-lettre-[^}]*?}}", "Lettre", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-symb-[^}]*?}}", "Symbole", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-ortho-alt-[^}]*?}}", "Variante orthographique", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-abrev-[^}]*?}}", "Abreviation", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -num- only matches names whose first segment is exactly num, so -nom- sections are not
        ' affected.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-num-[^}]*?}}", "Numerotation", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The dash after "pron" keeps this from matching -pronom- sections, which have "om" before
        ' their dash.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-pron-[^}]*?}}", "Prononciation", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The relation sections from here to -dial- become plain capitalised words. -homo- and the
        ' later -holo- differ at the third letter, so neither captures the other.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-homo-[^}]*?}}", "Homophones", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-paro-[^}]*?}}", "Paronymes", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-var-[^}]*?}}", "Variantes", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -syn- and -q-syn- start with different letters, so Synonymes cannot swallow
        ' Quasi-synonymes, whatever the order.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-syn-[^}]*?}}", "Synonymes", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-q-syn-[^}]*?}}", "Quasi-synonymes", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-dial-[^}]*?}}", "Variantes dialectales", System.Text.RegularExpressions.RegexOptions.Compiled)

        ' This matches the exact name only and accepts no parameters.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-trad-}}", "<h5 l=4><b>Traductions</b></h5>", System.Text.RegularExpressions.RegexOptions.Compiled)

        ' Both groups are lazy, so $1 stops at the first | after the name and $2 runs up to the
        ' first }}. {{pron-rég|fr|abc}} gives "fr: [abc]", and a third parameter stays inside $2
        ' together with its pipe.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{pron-rég\|(.*?)\|(.*?)}}", "$1: [$2]", System.Text.RegularExpressions.RegexOptions.Compiled)


        ' -compos- is the section form. The dash-less {{compos...}} usage label is reached much
        ' later.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-compos-[^}]*?}}", "Mots composes", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-exp-[^}]*?}}", "Expressions", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-gent-[^}]*?}}", "Gentiles", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-ant-[^}]*?}}", "Antonymes", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-apr-[^}]*?}}", "Mots apparentes", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -drv-int- must stay above -drv-, whose prefix also matches it. In this order
        ' {{-drv-int-}} gives derives and {{-drv-}} gives Mots derives.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-drv-int-[^}]*?}}", "derives", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-drv-[^}]*?}}", "Mots derives", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-voc-[^}]*?}}", "Vocabulaire apparente", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' -hyper- and -hypo- differ at their fourth letter, so the order of these lines does not
        ' matter.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-hyper-[^}]*?}}", "Hyperonymes", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-holo-[^}]*?}}", "Holonymes", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-hypo-[^}]*?}}", "Hyponymes", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-mero-[^}]*?}}", "Meronymes", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-tropo-[^}]*?}}", "Troponymes", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The note section becomes the plain label Notes, and the text that follows the template
        ' stays where it is.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{-note-[^}]*?}}", "Notes", System.Text.RegularExpressions.RegexOptions.Compiled)

        ' The grammar and usage templates below are matched by name prefix with no dash, except
        ' the single letters and mf, which take the exact name: {{m}} and {{m|fr}} both become
        ' <i>masculin</i>, while {{mpl}} and {{math}} are left for their own lines. These patterns
        ' are case-sensitive, so capitalised names such as the regions further down are not
        ' caught here.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{m(?=[|}])[^}]*?}}", "<i>masculin</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The lookahead demands | or } right after f, so fsing, fpl, fn, femin, fam, fig and the
        ' other names starting with f pass on to their own lines. {{f}} and {{f|fr}} become
        ' <i>feminin</i>.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{f(?=[|}])[^}]*?}}", "<i>feminin</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The same exact-name rule applies to c: {{c}} becomes <i>commun</i>, while cardin, coll,
        ' comp and the subject names beginning with c survive this line.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{c(?=[|}])[^}]*?}}", "<i>commun</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Only {{n}} or {{n|...}} match. nsing on the next line, nomin and neol are left alone by
        ' the lookahead.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{n(?=[|}])[^}]*?}}", "<i>neutre</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' nsing has no lookahead, so any name beginning nsing matches, with or without parameters.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{nsing[^}]*?}}", "<i>neutre singulier</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' {{mf}} survived the m line because there the character after m is f, not | or }. The
        ' lookahead here in turn lets {{mf?}} through to the next line.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{mf(?=[|}])[^}]*?}}", "<i>masculin et feminin identiques</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' \? escapes the question mark, so the name is literally mf? and not an optional f.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{mf\?[^}]*?}}", "<i>masculin ou feminin</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' This matches only the bare {{s}} or {{singulier}}. The optional group allows no
        ' parameters, so {{s|fr}} is not matched by this line.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{s(ingulier)?}}", "<i>singulier</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' This uses the same exact-only form, matching only {{d}} or {{duel}}.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{d(uel)?}}", "<i>duel</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The pp line further down also fits ppart, so this line must stay above it. Swapped,
        ' {{ppart}} would read participe passe.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{ppart[^}]*?}}", "<i>pluriel partitif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' This matches the exact {{p}} only; a parameterised {{p|...}} is not matched here.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{p}}", "<i>pluriel</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' inv is a bare prefix, so {{inv}}, {{inv|fr}} and longer names starting with inv all
        ' become invariable.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{inv[^}]*?}}", "<i>invariable</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The lookahead skips spec and sport, leaving them for (Specialement) and the Sport
        ' subject label. {{sp}} and {{sp|fr}} match here.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{sp(?!ec|ort)[^}]*?}}", "<i>singulier et pluriel identiques</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' msing and mpl survive the m line because the lookahead there requires | or } right after
        ' the m.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{msing[^}]*?}}", "<i>masculin singulier</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' mpl is a prefix, so {{mpl|fr}} matches as well as {{mpl}}.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{mpl[^}]*?}}", "<i>masculin pluriel</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' fsing, fpl and fn reach these lines for the same reason: the f line accepts only an
        ' exact f.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{fsing[^}]*?}}", "<i>feminin singulier</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{fpl[^}]*?}}", "<i>feminin pluriel</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{fn[^}]*?}}", "<i>feminin ou neutre</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The lookahead keeps genit and genet away from this prefix, so {{genit}} reaches genitif
        ' and {{genet...}} reaches the Genetique label. {{gen|fr}} gives generalement.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{gen(?!it|et)[^}]*?}}", "<i>generalement</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' accord and accus share acc but differ after it, so the order of their lines does not
        ' matter.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{accord[^}]*?}}", "<i>forme accordee</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{ablat[^}]*?}}", "<i>ablatif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{accus[^}]*?}}", "<i>accusatif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{allat[^}]*?}}", "<i>allatif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{cardin[^}]*?}}", "<i>cardinal</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{coll[^}]*?}}", "<i>collectif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The lookahead skips compos, which becomes (En composition) later. {{comp}} and
        ' {{compar}} both give comparatif.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{comp(?!os)[^}]*?}}", "<i>comparatif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{datif[^}]*?}}", "<i>datif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' exager must stay above the shorter exag usage label further down. After it, {{exager}}
        ' would come out as (Par exageration).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{exager[^}]*?}}", "<i>exageratif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' genit is reachable only because the gen line's lookahead excluded it.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{genit[^}]*?}}", "<i>genitif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{instr[^}]*?}}", "<i>instrumental</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' locat does not collide with loc-la, which has a dash after loc, and the -loc- section
        ' names all start with a dash.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{locat[^}]*?}}", "<i>locatif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' nomin and nom-depose differ at the fourth character, so each line finds its own
        ' templates.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{nomin[^}]*?}}", "<i>nominatif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{ordin[^}]*?}}", "<i>ordinal</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{poss[^}]*?}}", "<i>possessif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{resp[^}]*?}}", "<i>respectif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' super matches any name beginning with super, so {{superl}} also becomes superlatif.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{super[^}]*?}}", "<i>superlatif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{vocat[^}]*?}}", "<i>vocatif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' These names start with a digit, so none of the letter prefixes above can take them
        ' first.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{1ergroupe[^}]*?}}", "<i>1er groupe (conjugaison)</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{2egroupe[^}]*?}}", "<i>2e groupe (conjugaison)</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{3egroupe[^}]*?}}", "<i>3e groupe (conjugaison)</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' {{t}} here and {{i}} further down are exact-only, so {{t|fr}} is not matched by this
        ' line.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{t}}", "<i>transitif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' vtd and vti are prefixes, unlike the exact {{t}} above, so {{vtd|fr}} matches.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{vtd[^}]*?}}", "<i>transitif direct</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{vti[^}]*?}}", "<i>transitif indirect</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{i}}", "<i>intransitif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' prnl differs from the later pronl usage label at the third letter. The two give
        ' pronominal in italics and (Pronominal) in brackets.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{prnl[^}]*?}}", "<i>pronominal</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' impers and imperf share imper but differ after it, so neither line takes the other's
        ' templates.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{impers[^}]*?}}", "<i>impersonnel</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' def is a bare prefix, so any name starting with def, with or without parameters, becomes
        ' defectif.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{def[^}]*?}}", "<i>defectif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{rfl[^}]*?}}", "<i>reflechi</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' recip and the later refl differ at the third letter, and rfl on the line above differs
        ' from both at the second.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{recip[^}]*?}}", "<i>reciproque</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{irreg[^}]*?}}", "<i>flexion de verbe irregulier</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{imperf[^}]*?}}", "<i>infinitif imperfectif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' perf differs from the pers line further down at the fourth letter.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{perf[^}]*?}}", "<i>infinitif perfectif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' pp matches any name beginning with pp. ppart has already been converted above, so it no
        ' longer reaches this line.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{pp[^}]*?}}", "<i>participe passe</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' This must stay above the shorter "pre" pattern below, which would otherwise turn
        ' {{pres}} into <i>preterit</i>.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{pres[^}]*?}}", "<i>present</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Whatever still begins with pre reaches this line, so {{pre}} and {{pre|en}} give
        ' preterit. prnl, pronl and other names whose third letter is not e are unaffected.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{pre[^}]*?}}", "<i>preterit</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' majus and minus differ at the second letter: {{majus|fr}} gives <i>majuscule</i>.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{majus[^}]*?}}", "<i>majuscule</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{minus[^}]*?}}", "<i>minuscule</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' This is distinct from the -abrev- section template handled earlier. That name starts
        ' with a dash, so it never meets this prefix.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{abrev[^}]*?}}", "<i>abreviation</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{acron[^}]*?}}", "<i>acronyme</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' contr is a bare prefix, so {{contraction}} and {{contr|fr}} both become contraction.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{contr[^}]*?}}", "<i>contraction</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{hapax[^}]*?}}", "<i>hapax</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{palind[^}]*?}}", "<i>palindrome</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' sigle and the later sing line differ at the third letter, so {{sigle}} keeps its own
        ' label.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{sigle[^}]*?}}", "<i>sigle</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The plain dim line below also fits dim-lex, so this line must come first. Swapped,
        ' lexicalised diminutives would read diminutif.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{dim-lex[^}]*?}}", "<i>diminutif lexicalise</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{dim[^}]*?}}", "<i>diminutif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' loc-la has no leading dash, so it is separate from the -loc- section templates handled
        ' earlier.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{loc-la[^}]*?}}", "<i>locution latine</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{nom-depose[^}]*?}}", "<i>nom depose</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The digits belong to the name, so only templates starting with ortho1990 match.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{ortho1990[^}]*?}}", "<i>(orthographe de 1990)</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' tradit and the later transit and transp labels differ at the fourth letter.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{tradit[^}]*?}}", "<i>(orthographe traditionnelle)</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{demo[^}]*?}}", "<i>demonstratif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' indec has to come before ind, whose prefix would otherwise claim it as <i>indefini</i>.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{indec[^}]*?}}", "<i>indeclinable</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The lookahead keeps inden and indus for (Indenombrable) and the Industrie label. indec
        ' is already gone, so {{ind}} and {{indef}} give indefini.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{ind(?!en|us)[^}]*?}}", "<i>indefini</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' pers runs after perf has been converted, and the two names differ at the fourth letter
        ' anyway.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{pers[^}]*?}}", "<i>personnel</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{poss[^}]*?}}", "<i>possessif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' rela and the later reli subject label differ at the fourth letter.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{rela[^}]*?}}", "<i>relatif</i>", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' From here on, usage labels are written in parentheses rather than in italics, matching
        ' the style of the region and subject labels further down.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{femin[^}]*?}}", "(Au feminin)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' mascul and femin are prefixes, so {{masculin}} gives (Au masculin) and {{feminin|fr}}
        ' gives (Au feminin).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{mascul[^}]*?}}", "(Au masculin)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Only the sing templates not taken by the exact {{s}}/{{singulier}} line reach this one.
        ' So {{singulier}} gives <i>singulier</i> but {{singulier|fr}} gives (Au singulier).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{sing[^}]*?}}", "(Au singulier)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' pluri differs from pl-cour and pl-rare at the third character, so those reach their own
        ' lines.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{pluri[^}]*?}}", "(Au pluriel)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{enclit[^}]*?}}", "(Enclitique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' inden reaches this line only because the ind line's lookahead excluded it.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{inden[^}]*?}}", "(Indenombrable)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{intrans[^}]*?}}", "(Intransitif)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' pronl differs from the earlier prnl. The character after pron keeps it apart from
        ' pron-rég, which has a dash there.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{pronl[^}]*?}}", "(Pronominal)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' refl and the earlier rfl are separate names with separate labels.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{refl[^}]*?}}", "(Reflechi)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{transit[^}]*?}}", "(Transitif)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{absol[^}]*?}}", "(Absolument)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' anal and the anat subject label differ at the fourth letter, so {{anatomie}} is not read
        ' as Par analogie.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{anal[^}]*?}}", "(Par analogie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' compos is reached only because the comp line's lookahead skipped it. The -compos-
        ' section form starts with a dash and was handled earlier.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{compos[^}]*?}}", "(En composition)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' ell is a bare prefix: {{ellipse}} and {{ell|fr}} both give (Par ellipse).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{ell[^}]*?}}", "(Par ellipse)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{euphem[^}]*?}}", "(Par euphemisme)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' exager has already been converted, so only the other exag names remain here, such as
        ' {{exag|fr}}.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{exag[^}]*?}}", "(Par exageration)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The space belongs to the template name, and [^}]*? then takes any parameters after it.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{par ext[^}]*?}}", "(Par extension)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The lookahead leaves figure for the (Figure de style) subject label. {{fig}} and
        ' {{fig|fr}} give (Figure).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{fig(?!ure)[^}]*?}}", "(Figure)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' hyperb is a dash-less name. The -hyper- section form was converted earlier.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{hyperb[^}]*?}}", "(Hyperbole)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{metaph[^}]*?}}", "(Par metaphore)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{meton[^}]*?}}", "(Par metonymie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' part has no dash, so it differs from the -part- section: {{part|fr}} gives (En
        ' particulier).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{part[^}]*?}}", "(En particulier)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{propre[^}]*?}}", "(Propre)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' spec arrives here because the sp line's lookahead skipped it.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{spec[^}]*?}}", "(Specialement)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{suite[^}]*?}}", "(Par suite)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{angl[^}]*?}}", "(Anglicisme)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The lookahead stops arch at archi, so {{archi...}} reaches the Architecture label, while
        ' {{arch}} and {{archaique}} give (Archaisme).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{arch(?!i)[^}]*?}}", "(Archaisme)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{arg[^}]*?}}", "(Argot)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' pl-cour and m-cour start with pl- and m-, so this cour prefix does not take them. The m
        ' line's lookahead had already let m-cour through.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{cour[^}]*?}}", "(Courant)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{pl-cour[^}]*?}}", "(Plus courant)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{m-cour[^}]*?}}", "(Moins courant)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' des is a bare prefix, so {{desuet}} and {{des|fr}} both give (Desuet).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{des[^}]*?}}", "(Desuet)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{enfant[^}]*?}}", "(Langage enfantin)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{erot[^}]*?}}", "(Erotique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' fam does not match the -nom-fam- or -flex-nom-fam- sections, which start with a dash.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{fam[^}]*?}}", "(Familier)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The lookahead leaves every name beginning with info for the Informatique label. {{inf}}
        ' and {{inf|fr}} give (Informel).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{inf(?!o)[^}]*?}}", "(Informel)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{injur[^}]*?}}", "(Injurieux)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' interj without a dash is the usage label. The -interj- section was converted earlier.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{interj[^}]*?}}", "(Interjection)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{iron[^}]*?}}", "(Ironique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{litt[^}]*?}}", "(Litteraire)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{melio[^}]*?}}", "(Melioratif)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{neol[^}]*?}}", "(Neologisme)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' onomat is the dash-less usage label. The -onoma- section form, with its leading dash,
        ' was converted earlier.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{onomat[^}]*?}}", "(Onomatopee)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{pej[^}]*?}}", "(Pejoratif)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{plais[^}]*?}}", "(Plaisanterie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' poet and the later poes subject label differ at the fourth letter.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{poet[^}]*?}}", "(Poetique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{popu[^}]*?}}", "(Populaire)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' prov here takes dash-less names only, so the proverb sections converted earlier are not
        ' affected: {{prov|fr}} gives (Proverbial).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{prov[^}]*?}}", "(Proverbial)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' rare and pl-rare differ from the first letter, so the order of these two lines is free.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{rare[^}]*?}}", "(Rare)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{pl-rare[^}]*?}}", "(Plus rare)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{sout[^}]*?}}", "(Soutenu)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Only the template itself is replaced. The text that follows it in the entry stays in
        ' place and reads as the body of the note.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{usage[^}]*?}}", "Note d’usage :", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{verlan[^}]*?}}", "(Verlan)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{vulg[^}]*?}}", "(Vulgaire)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' region is a prefix, so {{region|fr}} and {{regional}} both give (Regionalisme).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{region[^}]*?}}", "(Regionalisme)", System.Text.RegularExpressions.RegexOptions.Compiled)

        ' Region templates are matched by exact, case-sensitive name with no parameters, so
        ' {{Canada}} matches but {{Canada|fr}} does not. Each full name and its two-letter code
        ' map to the same label; for example, {{CA}} and {{Canada}} both give (Canada).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Acadie}}", "(Acadie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Each pattern is a single literal with no alternation, so every spelling of a region
        ' needs a line of its own. Adding a spelling means adding a line.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Allemagne}}", "(Allemagne)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{DE}}", "(Allemagne)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Antilles has no code line, so only the full name matches.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Antilles}}", "(Antilles)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Australie}}", "(Australie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{AU}}", "(Australie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Autriche}}", "(Autriche)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{AT}}", "(Autriche)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Belgique}}", "(Belgique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{BE}}", "(Belgique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Bresil}}", "(Bresil)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{BR}}", "(Bresil)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Canada}}", "(Canada)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{CA}}", "(Canada)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Chili}}", "(Chili)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{CL}}", "(Chili)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Congo}}", "(Congo)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{CG}}", "(Congo)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' RDCongo and CD expand to the country's full name, which is longer than either template
        ' name.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{RDCongo}}", "(Republique democratique du Congo)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{CD}}", "(Republique democratique du Congo)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Espagne}}", "(Espagne)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{ES}}", "(Espagne)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The hyphen in Etats-Unis is literal. Outside a character class it has no special meaning
        ' in a pattern.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Etats-Unis}}", "(Etats-Unis)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{US}}", "(Etats-Unis)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Europe}}", "(Europe)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' EU and Europe give the same label, (Europe).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{EU}}", "(Europe)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{France}}", "(France)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{FR}}", "(France)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Gaspesie}}", "(Gaspesie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Grande-Bretagne has no two-letter line. The GB code further down gives (Royaume-Uni)
        ' instead.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Grande-Bretagne}}", "(Grande-Bretagne)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Haiti}}", "(Haiti)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{HT}}", "(Haiti)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Irlande}}", "(Irlande)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{IE}}", "(Irlande)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The space is matched literally, so the name must be written with exactly one space.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Le Mans}}", "(Le Mans)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Louisiane}}", "(Louisiane)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{IDLMadeleine}}", "(Iles-de-la-Madeleine)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Maurice and MU both give (Ile Maurice), which adds the word Ile that the template name
        ' lacks.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Maurice}}", "(Ile Maurice)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{MU}}", "(Ile Maurice)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Mexique}}", "(Mexique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{MX}}", "(Mexique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Normandie}}", "(Normandie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Pays-Bas}}", "(Pays-Bas)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{NL}}", "(Pays-Bas)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Portugal}}", "(Portugal)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{PT}}", "(Portugal)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Provence}}", "(Provence)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Quebec}}", "(Quebec)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{QC}}", "(Quebec)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Royaume-Uni}}", "(Royaume-Uni)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{GB}}", "(Royaume-Uni)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Suisse}}", "(Suisse)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{CH}}", "(Suisse)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Velay is the last region. Any other capitalised template, or a region with parameters,
        ' stays in the text, because every later pattern starts with a lowercase letter.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{Velay}}", "(Velay)", System.Text.RegularExpressions.RegexOptions.Compiled)

        ' Subject labels use .*? instead of [^}]*?, so a match may cross a single } and ends at
        ' the first }} on the same line. Without Singleline, a template whose }} sits on a later
        ' line is left as it is. For example, {{aero|fr}} becomes (Aeronautique).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{aero.*?}}", "(Aeronautique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The leading space in this label and the next is part of the replacement, so these two
        ' put a space before the parenthesis.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{agri.*?}}", " (Agriculture)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{anat.*?}}", " (Anatomie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' antiq is matched from here on. No earlier dash-less line starts with ant.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{antiq.*?}}", "(Antiquite)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' archi reaches this label only because the Archaisme line's lookahead refused it.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{archi.*?}}", "(Architecture)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{arme.*?}}", "(Armement)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{arts.*?}}", "(Arts)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' astrol and astron differ at the sixth letter, so their order does not matter.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{astrol.*?}}", "(Astrologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{astron.*?}}", "(Astronomie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{automo.*?}}", "(Automobile)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{audiovi.*?}}", "(Audiovisuel)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' bioch and biol share bio and differ at the fourth letter, so their order is free.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{bioch.*?}}", "(Biochimie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{biol.*?}}", "(Biologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{botan.*?}}", "(Botanique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' chas, chim and chir are separate prefixes, and none is the start of another, so their
        ' order is free.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{chas.*?}}", "(Chasse)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{chim.*?}}", "(Chimie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{chir.*?}}", "(Chirurgie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{cine.*?}}", "(Cinema)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The exact c line and the comp and coll prefixes above do not fit comm, so {{comm}}
        ' arrives here and gives (Commerce).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{comm.*?}}", "(Commerce)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{constr.*?}}", "(Construction)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{cuis.*?}}", "(Cuisine)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{danse.*?}}", "(Danse)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{didact.*?}}", "(Didactique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{diplo.*?}}", "(Diplomatique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{droit.*?}}", "(Droit)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{ecol.*?}}", "(Ecologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{econ.*?}}", "(Economie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{educ.*?}}", "(Education)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' electrot, electro and elec must keep this order, because each is a prefix of the one
        ' before it. {{electrotech}} gives Electrotechnique, {{electron}} gives Electronique and
        ' {{elec}} gives Electricite.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{electrot.*?}}", "(Electrotechnique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{electro.*?}}", "(Electronique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{elec.*?}}", "(Electricite)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' equi is a bare prefix, so any name beginning with equi gives (Equitation).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{equi.*?}}", "(Equitation)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{escrim.*?}}", "(Escrime)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{fanta.*?}}", "(Fantastique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' figure gets here because the Figure usage line's lookahead stopped at it.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{figure.*?}}", "(Figure de style)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{finan.*?}}", "(Finance)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{gastron.*?}}", "(Gastronomie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' genet comes through because the gen line's lookahead excluded it.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{genet.*?}}", "(Genetique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' geog, geol, geom and geoph differ at the fourth letter, so their order among themselves
        ' is free.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{geog.*?}}", "(Geographie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{geol.*?}}", "(Geologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{geom.*?}}", "(Geometrie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{geoph.*?}}", "(Geophysique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{glaciol.*?}}", "(Glaciologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{gram.*?}}", "(Grammaire)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{herald.*?}}", "(Heraldique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' histol must stay above hist, which would otherwise label histology templates as
        ' (Histoire).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{histol.*?}}", "(Histologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{hist.*?}}", "(Histoire)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{impr.*?}}", "(Imprimerie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' indus reaches this line because the ind line's lookahead excluded it.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{indus.*?}}", "(Industrie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' info is the name the Informel line's lookahead left alone, so {{info}} and
        ' {{informatique}} give (Informatique).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{info.*?}}", "(Informatique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{jardi.*?}}", "(Jardinage)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' juri and just share ju and differ at the third letter.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{juri.*?}}", "(Jurisprudence)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{just.*?}}", "(Justice)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{legis.*?}}", "(Legislation)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{ling.*?}}", "(Linguistique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{litt.*?}}", "(Litteraire)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{logi.*?}}", "(Logique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{mari.*?}}", "(Maritime)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' math is a prefix, so {{math}} and {{mathematiques}} both match. The exact-name m line
        ' did not take them.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{math.*?}}", "(Mathematiques)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{meca.*?}}", "(Mecanique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The longer medecine non conv name must come before mede, which would otherwise turn it
        ' into (Medecine). Its spaces are literal.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{medecine non conv.*?}}", "(Medecine non conventionnelle)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{mede.*?}}", "(Medecine)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' metal, meteorol and metrol differ at the fourth letter, so none of them is a prefix of
        ' another.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{metal.*?}}", "(Metallurgie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{meteorol.*?}}", "(Meteorologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{metrol.*?}}", "(Metrologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' mili and mineral differ at the third letter.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{mili.*?}}", "(Militaire)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{mineral.*?}}", "(Mineralogie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{musi.*?}}", "(Musique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{mycol.*?}}", "(Mycologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{mythol.*?}}", "(Mythologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{narratol.*?}}", "(Narratologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{naut.*?}}", "(Navigation)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{numis.*?}}", "(Numismatique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{oeno.*?}}", "(?nologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{opti.*?}}", "(Optique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{optom.*?}}", "(Optometrie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{orni.*?}}", "(Ornithologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{paleogr.*?}}", "(Paleographie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' pech differs at the third letter from both pedol and the earlier pej.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{pech.*?}}", "(Peche)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{pedol.*?}}", "(Pedologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' philo, photo and phys differ at the third letter. physiol must still run above phys on
        ' the next lines.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{philo.*?}}", "(Philosophie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{photo.*?}}", "(Photographie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' phys on the next line also fits physiol, so this line must stay above it. Swapped,
        ' physiology templates would read (Physique).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{physiol.*?}}", "(Physiologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{phys.*?}}", "(Physique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{poes.*?}}", "(Poesie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{polit.*?}}", "(Politique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' psychia and psychol differ at the sixth letter: {{psychiatrie}} gives (Psychiatrie).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{psychia.*?}}", "(Psychiatrie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{psychol.*?}}", "(Psychologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{rheto.*?}}", "(Rhetorique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{reli.*?}}", "(Religion)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{scol.*?}}", "(Scolaire)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{sociol.*?}}", "(Sociologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' sport comes through because the sp line's lookahead excluded it.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{sport.*?}}", "(Sport)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' stat is a bare prefix, so any name beginning with stat becomes (Statistiques).
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{stat.*?}}", "(Statistiques)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{sylv.*?}}", "(Sylviculture)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' tech and text differ at the third letter, so the order of these two lines is free.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{tech.*?}}", "(Technique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{text.*?}}", "(Textile)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' theat, theol and thermo differ at the fourth letter.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{theat.*?}}", "(Theatre)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{theol.*?}}", "(Theologie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{thermo.*?}}", "(Thermodynamique)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' transp and the earlier transit usage line differ at the sixth letter.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{transp.*?}}", "(Transport)", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{typog.*?}}", "(Typographie)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' The subject prefixes end here. A lowercase template that fits none of them can still be
        ' caught by the century, date, era or étyl steps below, and otherwise stays in the text.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{zool.*?}}", "(Zoologie)", System.Text.RegularExpressions.RegexOptions.Compiled)

        ' [^}]*? forbids a single } inside but keeps pipes in $1, so {{siècle|a}} gives "a siecle"
        ' and {{siècle|a|b}} gives "a|b siecle".
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{siècle\|([^}]*?)}}", "$1 siecle", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' Each of the first three parameters is [^|}]*, so it stops at the next pipe, and [^}]*
        ' then swallows any further ones: {{date|a|b|c|d}} gives "a b c". This call passes no
        ' RegexOptions.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{date\|([^|}]*)\|([^|}]*)\|([^|}]*)[^}]*}}", "$1 $2 $3")
        ' Dates with fewer than three parameters fall through to this line and keep any pipes:
        ' {{date|a}} gives "a" and {{date|a|b}} gives "a|b". It must stay after the three-part
        ' line, which would otherwise never see a date.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{date\|([^}]*?)}}", "$1", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' These two match the exact names only and accept no parameters.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{avJC}}", "av. J.-C", System.Text.RegularExpressions.RegexOptions.Compiled)
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{apJC}}", "ap. J.-C", System.Text.RegularExpressions.RegexOptions.Compiled)

        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{des}}", "(Desuet)", System.Text.RegularExpressions.RegexOptions.Compiled)
        ' This matches the exact {{vx}} only; {{vx|fr}} is not matched.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{vx}}", "(Vieilli)", System.Text.RegularExpressions.RegexOptions.Compiled)

        ' Declared without a value and assigned on the next line. The final Replace is its only
        ' user.
        Dim etylEvaluator As MatchEvaluator
        ' AddressOf binds the shared _etylTemplateEvaluator. Regex.Replace calls it once for each
        ' {{étyl|...}} match, left to right, and puts its returned string in place of the whole
        ' template.
        etylEvaluator = New System.Text.RegularExpressions.MatchEvaluator(AddressOf _etylTemplateEvaluator)

        ' No earlier pattern begins with é, so étyl templates reach this step untouched by the
        ' prefix lines above. Group 1 holds every parameter up to the first }}, pipes included:
        ' for {{étyl|la|fr}} the evaluator receives "la|fr". There is no Singleline, so the
        ' template must close on the line where it opens.
        entryPoint = System.Text.RegularExpressions.Regex.Replace(entryPoint, "{{étyl\|(.*?)}}", etylEvaluator, System.Text.RegularExpressions.RegexOptions.Compiled)

        ' Any template that no line above recognises is returned unchanged, braces included.
        Return entryPoint
    End Function
#End Region
End Class
