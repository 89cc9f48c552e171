Public Class UtilsTests
    <Fact>
    Public Sub LocaleTableFindsCodesInAnyCaseAndMakesPlaceholdersOnlyWhenNotLazy()
        Dim fr As Utils.Locale = Utils.LocaleFromLanguageCode("fr", False)
        Assert.Equal("French", fr.Language)
        Assert.Equal("fr", fr.LanguageCode)
        Assert.Same(fr, Utils.LocaleFromLanguageCode("FR", False))
        Assert.Equal(Utils.Locale.EnumTextDirection.RTL, Utils.LocaleFromLanguageCode("ar").TextDirection)
        Assert.Equal(Utils.Locale.EnumTextDirection.RTL, Utils.LocaleFromLanguageCode("fas").TextDirection)
        Assert.Equal(Utils.Locale.EnumTextDirection.RTL, Utils.LocaleFromLanguageCode("per").TextDirection)
        Assert.Equal("분류", Utils.LocaleFromLanguageCode("ko").WikiKeywords.Category)
        Assert.Null(Utils.LocaleFromLanguageCode("xx-unknown", True))
        Dim placeholder As Utils.Locale = Utils.LocaleFromLanguageCode("xx-unknown", False)
        Assert.Equal("xx-unknown", placeholder.Language)
        Assert.Equal("unknown", placeholder.Country)
    End Sub

    <Fact>
    Public Sub PelbenorLinkDecodesBackToTheLinkedTerm()
        Dim link As String = PelbenorTextUtils.BuildPelbenorLink("Big Apple", "wikt:New York's")
        Dim href As String = Text.RegularExpressions.Regex.Match(link, "href='pelbenor://""(.*?)""/'").Groups(1).Value
        Assert.DoesNotContain("New", href)
        Assert.Equal("New York&apos;s", PelbenorTextUtils.PelbenorDecodeString(href))
        Assert.Contains(">Big Apple</a>", link)
        Assert.Equal("plain", PelbenorTextUtils.PelbenorDecodeString("plain"))
    End Sub

    <Fact>
    Public Sub TitleCaseTakesTermsWithEmptyWords()
        Assert.True(PelbenorTextUtils.IsInTitleCase(""))
        Assert.False(PelbenorTextUtils.IsInTitleCase("Ice  cream"))
        Assert.Equal("Ice  Cream", PelbenorTextUtils.ToTitleCase("ice  cream"))
        Assert.Equal("", PelbenorTextUtils.ToTitleCase(""))
    End Sub

    <Fact>
    Public Sub WebRootWithNoStoredRootPathIsInTheProgramsFolder()
        FreshRegistry()
        Dim cache As Reflection.FieldInfo = GetType(Utils).GetField("_WebRootPath", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        cache.SetValue(Nothing, "")
        Assert.Equal(IO.Path.GetDirectoryName(GetType(Utils).Assembly.Location) & "\Web", Utils.WebRootPath)
        cache.SetValue(Nothing, "")
    End Sub

    <Fact>
    Public Sub FailedXmlRequestGivesADocumentWithNoResults()
        Assert.Equal(0, PelbenorHTTPUtils.GetHTTPResponseXMLNavigator("http://127.0.0.1:1/tracks").Select("/tracks/track").Count)
    End Sub
End Class
