Public Class FavoritesAndCommandsTests
    <Fact>
    Public Sub FavoritesAreAddedOnceRemovedAndKeptInTheRegistry()
        FreshRegistry()
        Utils.HandlePelbenorCmdProtocol("pelbenorcmd://AddFavorite|wikipediatranslateddefinitionretriever_en|wikipediatranslateddefinitionretriever_enwikipedia_en/")
        Utils.HandlePelbenorCmdProtocol("pelbenorcmd://addfavorite|wikipediatranslateddefinitionretriever_en|wikipediatranslateddefinitionretriever_enwikipedia_en/")
        FavoritesManager.Instance.AddFavorite("internetcheckretriever_en", "internetcheckretriever_en_en")
        Assert.Equal(1, FavoritesManager.Instance.FavoritesCount)

        ' After the reset, the one favorite must be read back from the registry.
        ResetSingleton(GetType(FavoritesManager))
        Dim fm As FavoritesManager = FavoritesManager.Instance
        Dim retriever As New WikipediaTranslatedDefinitionRetriever("en")
        Assert.True(retriever.IsFavorite)
        ' The id was stored in lower case, so this expects a lookup that ignores case.
        Assert.True(fm.IsDefinitionInFavorites("WikipediaTranslatedDefinitionRetriever_enWikipedia_en"))
        Assert.False(New WiktionaryTranslatedDefinitionRetriever("en").IsFavorite)

        Utils.HandlePelbenorCmdProtocol("pelbenorcmd://removefavorite|wikipediatranslateddefinitionretriever_en|wikipediatranslateddefinitionretriever_enwikipedia_en/")
        ResetSingleton(GetType(FavoritesManager))
        Assert.Equal(0, FavoritesManager.Instance.FavoritesCount)
        ' The retriever was made before the removal, so its IsFavorite has to ask the manager
        ' afresh.
        Assert.False(retriever.IsFavorite)

        ' The ids keep their case.
        Utils.HandlePelbenorCmdProtocol("pelbenorcmd://addfavorite|youtuberetriever_en|Apple_Pie/")
        Assert.Equal("Apple_Pie", FavoritesManager.Instance.GetAllFavorites()(0).DefinitionID)
    End Sub

    <Fact>
    Public Sub AddFavoriteWithTooFewFieldsThrows()
        FreshRegistry()
        ' One field after the command name is too few, and the handler indexes past the split
        ' fields.
        Assert.Throws(Of IndexOutOfRangeException)(Sub() Utils.HandlePelbenorCmdProtocol("pelbenorcmd://addfavorite|onlyone/"))
        Utils.HandlePelbenorCmdProtocol("pelbenorcmd://welcome/")
        ' The failed add and the welcome command leave no favorite behind.
        Assert.Equal(0, FavoritesManager.Instance.FavoritesCount)
    End Sub

    <Fact>
    Public Sub ShowMoreReleasesAPausedRetrieval()
        RetrievalManager.Instance.EvtContinueRetrieval.Reset()
        RetrievalManager.Instance.EvtMoreDefinitionsNeeded.Reset()
        Utils.HandlePelbenorCmdProtocol("pelbenorcmd://showmore/")
        Assert.True(RetrievalManager.Instance.EvtContinueRetrieval.WaitOne(0))
        Assert.True(RetrievalManager.Instance.EvtMoreDefinitionsNeeded.WaitOne(0))
    End Sub

    <Theory>
    <InlineData("pelbenorcmd://showlanguages/", 0)>
    <InlineData("pelbenorcmd://showsources/", 1)>
    Public Sub SettingsCommandsOpenTheDialogOnTheirTab(ByVal command As String, ByVal expectedTab As Integer)
        FreshRegistry()
        Dim shownTab As Integer = -1
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If TypeOf f Is dlgSettings AndAlso f.Visible Then
                                            ' Closed on the tick after it is seen, once its modal loop runs.
                                            If shownTab >= 0 Then closer.Stop() : f.DialogResult = DialogResult.Cancel
                                            ' The first tick that sees the dialog records its tab.
                                            ' The next tick sets Cancel above, which ends the
                                            ' modal loop and lets the command call return.
                                            shownTab = CType(f, dlgSettings).TabControl1.SelectedIndex
                                            Exit For
                                        End If
                                    Next
                                End Sub
        closer.Start()
        Utils.HandlePelbenorCmdProtocol(command)
        Assert.Equal(expectedTab, shownTab)
    End Sub
End Class
