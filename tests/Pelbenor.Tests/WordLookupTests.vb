Imports System.Threading

Public Class WordLookupTests
    ' Settings for a lookup in en + fr from Wikipedia, Wiktionary and "Did you mean?" (sources 0, 1, 3).
    Private Shared Sub UseSettings(ByVal batchSize As Integer, ByVal registrationOffered As Boolean)
        FreshRegistry()
        Dim key As Microsoft.Win32.RegistryKey = Utils.GetPelbenorRegistry().CreateSubKey("Settings")
        key.SetValue("TargetLocales", "en,fr,")
        key.SetValue("ActiveSources", "0,1,3,")
        key.SetValue("DefinitionBatchSize", batchSize)
        key.SetValue("RetrieversBatchSize", batchSize)
        key.SetValue("RegistrationOffered", registrationOffered)
        key.SetValue("RootPath", AppDomain.CurrentDomain.BaseDirectory)
        ResetSingleton(GetType(Settings))
        StubServer.Use()
    End Sub

    ' The stand-in engine shows the page text and the script calls it got in a TextBox inside the browser.
    Private Shared Function PageText() As String
        For Each c As Control In RetrievalManager.Instance.frmPelbenor.Browser.Controls
            If TypeOf c Is TextBox Then Return c.Text
        Next
        Return ""
    End Function

    Private Shared Function PumpUntil(ByVal done As Func(Of String, Boolean), Optional ByVal ms As Integer = 20000) As String
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until done(PageText()) OrElse sw.ElapsedMilliseconds > ms
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return PageText()
    End Function

    ' Hands the worker's progress to the popup's window, which lives on this test's thread (Mono's
    ' WindowsFormsSynchronizationContext posts to one control, made by whichever thread came first).
    Private Class PopupContext
        Inherits SynchronizationContext
        Private ReadOnly _popup As Control = RetrievalManager.Instance.frmPelbenor
        Public Overrides Sub Post(ByVal d As SendOrPostCallback, ByVal state As Object)
            _popup.BeginInvoke(d, state)
        End Sub
    End Class

    Private Shared _previousContext As SynchronizationContext

    ' Looks the term up and pumps until done holds and the run is over or paused for "Give me more".
    Private Shared Function Lookup(ByVal term As String, ByVal done As Func(Of String, Boolean)) As String
        _previousContext = SynchronizationContext.Current
        ResetSingleton(GetType(RetrievalManager))
        RetrievalManager.Instance.ActivatePelbenorWindow() ' the popup is open before a term is typed, as from the tray
        Application.DoEvents()
        SynchronizationContext.SetSynchronizationContext(New PopupContext())
        RetrievalManager.Instance.RetrieveAndDisplay(term)
        Return PumpUntil(Function(p) done(p) AndAlso Not RetrievalManager.Instance.IsBusy())
    End Function

    ' Cancels the run (its waiting retrievers stop), hides the popup and forgets it, so no later test meets them.
    Private Shared Sub EndLookup()
        RetrievalManager.Instance.CancelRetrieval()
        RetrievalManager.Instance.frmPelbenor.Hide()
        PumpUntil(Function(p) False, 300)
        SynchronizationContext.SetSynchronizationContext(_previousContext)
        ResetSingleton(GetType(RetrievalManager))
    End Sub

    <Fact>
    Public Sub AppleGivesBothLanguagesInBatchesAndOffersRegistrationOnce()
        UseSettings(2, False)
        Dim offered As Integer = 0
        Dim closer As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If TypeOf f Is RegistrationForm AndAlso f.Visible Then offered += 1 : f.DialogResult = DialogResult.Cancel : Exit For
                                    Next
                                End Sub
        closer.Start()
        Try
            Dim page As String = Lookup("apple", Function(p) p.Contains("showMoreButton(True"))
            Assert.Contains("The apple is the round fruit of the apple tree", page)
            Assert.Contains("""wikipediatranslateddefinitionretriever_enwikipedia_en""", page)
            Assert.Contains("La pomme est le fruit du pommier", page)
            Assert.Contains("""wikipediatranslateddefinitionretriever_enwikipedia_fr""", page)
            Assert.DoesNotContain("Wiktionary", page)

            Utils.HandlePelbenorCmdProtocol("pelbenorcmd://showmore/")
            page = PumpUntil(Function(p) p.Contains("A round fruit") AndAlso p.Contains("Du vieil anglais") AndAlso Not RetrievalManager.Instance.IsBusy())
            Assert.Contains("A round fruit with red, yellow or green skin", page)
            Assert.Contains("French: pomme feminine", page)
            Assert.Contains("Du vieil anglais æppel.", page)
            Assert.Contains("La pomme est le fruit du pommier", page)
            Assert.Equal(1, offered)
            Assert.True(Settings.Instance.RegistrationOffered)
            Utils.HandlePelbenorCmdProtocol("pelbenorcmd://showmore/") ' the last retriever ("Did you mean?") runs to the end
            PumpUntil(Function(p) Not RetrievalManager.Instance.IsBusy())
        Finally
            closer.Stop()
            EndLookup()
        End Try
    End Sub

    <Theory>
    <InlineData("appel", "Did you mean: apple")>
    <InlineData("zzxqj", "No results were found for zzxqj.")>
    <InlineData("", "Type a word in the box above and press Enter.")>
    Public Sub OtherTermsGiveTheirMessage(ByVal term As String, ByVal message As String)
        UseSettings(5, True)
        Try
            Dim page As String = Lookup(term, Function(p) p.Contains(message) AndAlso p.Contains("showMoreButton(False"))
            Assert.Contains(message, page)
            Assert.DoesNotContain("Wikipedia", page)
            Assert.DoesNotContain(" ,", page)
        Finally
            EndLookup()
        End Try
    End Sub

    Private Shared Function Parse(ByVal wikitext As String, Optional ByVal lang As String = "en", Optional ByVal term As String = "apple") As String
        Return WikimediaUtils.ParseWikiMediaDefinition(wikitext, term, New Collection, Utils.LocaleFromLanguageCode(lang, False), WikimediaProjectsEnum.Wikipedia)
    End Function

    <Fact>
    Public Sub TemplatesBecomeTextAndUnknownOnesGo()
        Dim html As String = Parse("{{lang-fr|une pomme}} {{a|US}} {{IPA|/x/}} {{m}}, {{plural of|apples}} and {{term|pomme|apple|gloss=fruit}}.{{cite web|title=T}}{{unknown|q}}")
        Assert.Equal("French: une pomme (US) IPA: /x/ masculine, <i>plural of</i> " & PelbenorTextUtils.BuildPelbenorLink("apples", "apples") & _
                     " and <i>" & PelbenorTextUtils.BuildPelbenorLink("apple", "pomme") & "</i> (" & ChrW(8220) & "fruit" & ChrW(8221) & ").", html)
        Assert.Equal("<b>fr</b> <i>x</i> [a]", Parse("'''fr''' ''x'' {{pron|a|fr}}", "fr"))
    End Sub

    <Fact>
    Public Sub FrenchEntrySectionsAndLabelsGetTheirOwnText()
        Dim html As String = Parse("== Français ==" & vbLf & "{{-nom-pr-|fr}}" & vbLf & "Paris {{mpl}} {{electro|fr}}, {{siècle|XVI}}, {{date|1|janvier|2000}}, {{pron-rég|Paris|pa.ʁi}}" & vbLf & _
                                   "{{-verb-pr-|fr}} a" & vbLf & "{{-adj-dem-|fr}} b" & vbLf & "{{-flex-art-part-|fr}} c" & vbLf & "{{-flex-pronom-pers-|fr}} d" & vbLf & "{{-loc-phr-|fr}} e" & vbLf & "{{-flex-adj-indef-|fr}}" & vbLf & "f", "fr", "Paris")
        For Each label As String In {"Nom propre", "<i>masculin pluriel</i>", "(Electronique)", "XVI siecle", "1 janvier 2000", "Paris: [pa.ʁi]", "Pronominal", _
                                     "adjectifs demonstratifs", "articles partitifs", "pronoms personnels", "locutions phrases", "adjectif indefini"}
            Assert.Contains(label, html)
        Next
    End Sub

    <Fact>
    Public Sub LinksBecomePelbenorLinksAndOtherNamespacesGo()
        Dim html As String = Parse("A [[Fruit]] of the [[Rosaceae|rose family]], see [[w:Pear|pear]].[[Category:Fruits]][[Image:x.jpg|thumb|An apple]]" & vbLf & "[[de:Apfel]]")
        Assert.Equal("A " & PelbenorTextUtils.BuildPelbenorLink("Fruit", "Fruit") & " of the " & PelbenorTextUtils.BuildPelbenorLink("rose family", "Rosaceae") & _
                     ", see " & PelbenorTextUtils.BuildPelbenorLink("pear", "Pear") & ".", html)
        Assert.Contains("pelbenor://""80@0@111@0@109@0@109@0@101@0@""/'", Parse("[[Pomme|pomme]] [[Catégorie:Fruit]]", "fr"))
        Assert.DoesNotContain("Fruit", Parse("[[Pomme|pomme]] [[Catégorie:Fruit]]", "fr"))
        Assert.DoesNotContain("श्रेणी", Parse("[[सेब]] [[श्रेणी:फल]]", "hi"))
        Assert.Equal("&rarr; " & PelbenorTextUtils.BuildPelbenorLink("Apple", "Apple"), Parse("#REDIRECT [[Apple]]"))
    End Sub

    <Fact>
    Public Sub StubsAreHiddenUnlessShown()
        FreshRegistry()
        Assert.Equal("", Parse("The quince is a tree." & vbLf & "{{stub}}", "en", "quince"))
        Assert.Equal("", Parse("Le coing est un fruit." & vbLf & "{{ébauche|botanique}}", "fr", "coing"))
        Settings.Instance.ShowStubs = True
        Dim html As String = Parse("The quince is a tree." & vbLf & "{{stub}}", "en", "ice cream")
        Assert.StartsWith("The quince is a tree.", html)
        Assert.Contains("<a href='http://en.wiktionary.org/w/index.php?title=ice%20cream&action=edit'>" & Utils.GetResourceManager.GetString("lblStub.Text") & "</a>", html)
        Assert.Contains("Le coing est un fruit.", Parse("Le coing est un fruit." & vbLf & "{{ébauche|botanique}}", "fr", "coing"))
        Settings.Instance.ShowStubs = False
    End Sub

    <Fact>
    Public Sub ArticlesAreCutBeforeTheirThirdTopSection()
        Dim sections As String = "Intro." & vbLf & "== One ==" & vbLf & "a" & vbLf & "=== Sub ===" & vbLf & "b" & vbLf & "== Two ==" & vbLf & "c" & vbLf
        Assert.DoesNotContain("full article", Parse(sections))
        Dim html As String = Parse(sections & "== Three ==" & vbLf & "d", "en", "New York")
        Assert.Contains("Two", html)
        Assert.DoesNotContain("Three", html)
        Assert.EndsWith("<p class='footnote'><a href='http://en.wikipedia.org/wiki/New_York'>Click to read the full article</a></p>", html)
    End Sub

    <Fact>
    Public Sub RussianQuotationsShowTheQuotedText()
        Assert.Equal("<i>«Яблоко красное»</i>", Parse("{{цитата|Яблоко красное|автор=Пушкин|дата=1830}}", "ru"))
    End Sub
End Class
