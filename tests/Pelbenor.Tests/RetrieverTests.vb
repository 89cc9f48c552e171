''' <summary>
''' The word retrievers that no source list offers: the GCIDE dictionary file and mobile Wikipedia.
''' </summary>
Public Class RetrieverTests
    ' Other tests expect the system proxy.
    Private Sub ResetProxy()
        Settings.Instance.UseProxy = False
        Settings.Instance.InvalidateProxy()
    End Sub

    ''' <summary>
    ''' The first definition the retriever's callback gets, or Nothing when none comes within 20 s.
    ''' </summary>
    Private Shared Function Lookup(ByVal r As IDefinitionRetriever, ByVal term As String) As String
        Dim got As String = Nothing
        Dim done As New Threading.ManualResetEvent(False)
        r.AsyncGetDefinition(term, RetrievalManager.Instance.CurrentWorkerId, Function(d As String, id As String, more As Boolean, w As Integer, full As Boolean)
                                                                                    If got Is Nothing Then got = d
                                                                                    done.Set()
                                                                                    Return ""
                                                                                End Function)
        done.WaitOne(20000)
        Return got
    End Function

    <Fact>
    Public Sub GCideGivesTheHeadwordsParagraphsFromTheProgramsFolder()
        FreshRegistry()
        Utils.GetPelbenorRegistry().CreateSubKey("Settings").SetValue("RootPath", AppDomain.CurrentDomain.BaseDirectory)
        Dim f As String = Utils.WebRootPath & "\gcide.xml"
        IO.File.WriteAllText(f, "<dict><p><hw>Apple</hw> <def>The fruit of the apple tree.</def></p><p><sn>2.</sn> <def>The apple tree.</def></p>" & _
                                "<p><hw>Banana</hw> <def>A long yellow fruit.</def></p><p><hw>Cider</hw> <def>Pressed apple juice.</def></p><p><sn>2.</sn> <def>Cider vinegar.</def></p></dict>")
        Try
            Dim apple As String = Lookup(New GCideRetriever("en"), "apple")
            Assert.Contains("<hw>Apple</hw>", apple)
            Assert.Contains("<def>The fruit of the apple tree.</def><sn>2.</sn>", apple)
            Assert.Contains("<def>The apple tree.</def></div>", apple)
            ' No paragraph of another headword follows the last one.
            Assert.Contains("<def>Cider vinegar.</def></div>", Lookup(New GCideRetriever("en"), "cider"))
        Finally
            IO.File.Delete(f)
        End Try
    End Sub

    <Fact>
    Public Sub MobileWikipediaGivesTheArticleWithItsFlagAndLinksToTheLinkedArticles()
        FreshRegistry()
        StubServer.Use()
        Utils.GetPelbenorRegistry().CreateSubKey("Settings").SetValue("RootPath", AppDomain.CurrentDomain.BaseDirectory)
        Try
            ' More lookups than the connections a host may hold open at once.
            For Each term As String In {"apple", "Apples", "apple", "apple"}
                Dim d As String = Lookup(New MobileWikipediaDefinitionRetriever("en"), term)
                Assert.StartsWith("<div class='definition'><p><img alt='English' src='", d)
                Assert.Contains("round <a href='pelbenor://""Fruit""/' alt='Look up Fruit'>fruit</a> of the <a href='pelbenor://""apple_tree""/' alt='Look up apple_tree'>apple tree</a>", d)
            Next
        Finally
            ResetProxy()
        End Try
    End Sub
End Class
