Imports System.Reflection

Public Class MediaRetrieverTests
    Implements IDisposable
    ''' <summary>
    ''' These are the retrievers that the no-hit and wall tests run. Each needs a constructor taking
    ''' the language string, since Run creates it with "en".
    ''' </summary>
    Private Shared ReadOnly AllTypes As Type() = {GetType(YouTubeRetriever), GetType(BlipTvRetriever), GetType(VeohRetriever), GetType(VimeoRetriever), GetType(PicasaRetriever), GetType(SoundCloudRetriever)}

    ''' <summary>
    ''' Runs the retriever's own GetDefinitions against the stand-in service and returns the
    ''' (definition, id) pairs its callback got, checking that the last one is the empty end mark.
    ''' </summary>
    Private Shared Function Run(ByVal t As Type, ByVal term As String) As List(Of String())
        Dim rm As RetrievalManager = RetrievalManager.Instance
        ' Both events are set first, so a retrieval that waits on them goes on at once on this
        ' thread.
        rm.EvtContinueRetrieval.Set()
        rm.EvtFavoritesFinished.Set()
        Dim r As DefinitionRetrieverBase = CType(Activator.CreateInstance(t, "en"), DefinitionRetrieverBase)
        Dim got As New List(Of String())
        Dim cb As IDefinitionRetriever.ProgressCallback = Function(d As String, id As String, more As Boolean, w As Integer, full As Boolean)
                                                              got.Add({d, id})
                                                              Return ""
                                                          End Function
        ' The callback goes straight into the base class's private field, and its type must be
        ' IDefinitionRetriever.ProgressCallback or SetValue throws.
        GetType(DefinitionRetrieverBase).GetField("_callback", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(r, cb)
        r.GetDefinitions(New GetDefinitionParams With {.term = term, .workerID = rm.CurrentWorkerId})
        ' An empty list makes this index -1 and throws, so a retriever that never calls back fails
        ' here too.
        Assert.Equal({"", ""}, got(got.Count - 1))
        got.RemoveAt(got.Count - 1)
        Return got
    End Function

    ' Other tests expect the system proxy.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit disposes the class instance it made for each test, so after every test the proxy
        ' is switched off and the cached one dropped.
        Settings.Instance.UseProxy = False
        Settings.Instance.InvalidateProxy()
    End Sub

    Private Shared Sub Fresh(Optional ByVal wall As Boolean = False)
        FreshRegistry()
        StubServer.Use()
        ' RootPath points at the folder of the test binaries.
        Utils.GetPelbenorRegistry().CreateSubKey("Settings").SetValue("RootPath", AppDomain.CurrentDomain.BaseDirectory)
        ' The one flag turns the video wall and the picture wall on or off together.
        Settings.Instance.UseCoolirisWallVideo = wall
        Settings.Instance.UseCoolirisWallPictures = wall
    End Sub

    <Theory>
    <InlineData(GetType(YouTubeRetriever), "<embed src=""http://www.youtube.com/v/Ap1ePieBk01""", "youtube.com/v/OrchVisit02""", "youtube.com/v/CiderPrs003""")>
    <InlineData(GetType(BlipTvRetriever), "<embed src=""http://blip.tv/play/2610001"" type=""application/x-shockwave-flash"" width=""100%""")>
    <InlineData(GetType(VeohRetriever), "veohplayer.swf?permalinkId=v1820001AppLe&id=", "permalinkId=v1820002CidEr&")>
    <InlineData(GetType(VimeoRetriever), "moogaloop.swf?clip_id=7310001&amp;", "clip_id=7310002&amp;")>
    <InlineData(GetType(PicasaRetriever), "src='http://lh3.ggpht.com/orchardlens/5400001/s288/5410001.jpg'|href='http://picasaweb.google.com/lh/photo/5410001'|<b>Red apples</b> - orchardlens<br/>A basket of red apples at the market.", "<b>Apple blossom</b> - orchardlens<br/>Pink apple blossom in April.")>
    <InlineData(GetType(SoundCloudRetriever), "url=http://soundcloud.com/orchard-band/apple-tree-song&amp;|Apple Tree Song  by  <a href='pelbenor://""|alt='Look up Orchard Band'>Orchard Band</a>", "Apples and Pears  by  <a href='pelbenor://""|>Market Voices</a>")>
    Public Sub EachCatalogueHitGivesOneDecoratedDefinition(ByVal t As Type, ByVal ParamArray expected As String())
        Fresh()
        Dim got As List(Of String()) = Run(t, "apple")
        ' The number of definitions must equal the number of expected strings, for example three
        ' YouTube hits for apple and one Blip.tv hit.
        Assert.Equal(expected.Length, got.Count)
        For i As Integer = 0 To got.Count - 1
            Assert.StartsWith(t.Name.ToLower & "_en_", got(i)(1))
            Assert.StartsWith("<div class='definition' id='" & got(i)(1) & "'>", got(i)(0))
            ' Each expected string holds |-separated parts, and all of them must appear in the
            ' definition at the same place in callback order.
            For Each part As String In expected(i).Split("|"c)
                Assert.Contains(part, got(i)(0))
            Next
        Next
    End Sub

    <Fact>
    Public Sub ATermNoCatalogueHasGivesOnlyTheFinalEmptyCallback()
        Fresh()
        For Each t As Type In AllTypes
            ' The nonsense term matches nothing, so once Run removes the end mark the list is
            ' empty.
            Assert.Empty(Run(t, "qwzrtx"))
        Next
    End Sub

    <Fact>
    Public Sub CoolirisWallSettingsGiveTheWallForTheTermInstead()
        Fresh(True)
        For Each t As Type In AllTypes
            Dim got As List(Of String()) = Run(t, "apple pie")
            If t Is GetType(YouTubeRetriever) OrElse t Is GetType(PicasaRetriever) Then
                ' YouTube and Picasa each give one wall definition whose id ends in _en_en. Its
                ' feed URL carries the term with the space escaped as %20.
                Assert.Equal(t.Name.ToLower & "_en_en", Assert.Single(got)(1))
                Assert.Contains("cooliris.swf", got(0)(0))
                Assert.Contains("feed=api://" & If(t Is GetType(YouTubeRetriever), "www.youtube.com", "picasaweb.google.com") & "/?search=apple%20pie&", got(0)(0))
            ElseIf t IsNot GetType(SoundCloudRetriever) Then
                Assert.Empty(got)
            End If
        Next
    End Sub
End Class
