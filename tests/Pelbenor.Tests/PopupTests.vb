''' <summary>
''' Drives the popup form and RetrievalManager: term history, layout on resize, tray-menu and close
''' handling, the invite height command and the invite retriever. Lookups run on the manager's
''' private BackgroundWorker, so Settle pumps messages until that worker is idle before each check.
''' Several tests call ResetSingleton before and after, so the next RetrievalManager.Instance and
''' its form are built from the registry they set and are not reused by another test.
''' </summary>
Public Class PopupTests
    Private Sub Pump(ByVal ms As Integer)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(ms)
        While DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Waits for the retrieval a history step or lookup started to end, so none is left running.
    ''' </summary>
    Private Sub Settle(ByVal rm As RetrievalManager)
        Dim worker As ComponentModel.BackgroundWorker = GetType(RetrievalManager).GetField("_worker", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(rm)
        ' Returns after five seconds even if the worker is still busy. The loop pumps at least
        ' once.
        Dim until As DateTime = DateTime.Now.AddSeconds(5)
        Do
            Pump(50)
        Loop While worker.IsBusy AndAlso DateTime.Now < until
    End Sub

    Private Sub Look(ByVal rm As RetrievalManager, ByVal term As String)
        rm.RetrieveAndDisplay(term)
        Settle(rm)
    End Sub

    <Fact>
    Public Sub HistoryWalksBackAndForwardAndANewTermDropsTheForwardEntries()
        FreshRegistry()
        Utils.GetPelbenorRegistry().CreateSubKey("Settings").SetValue("RegistrationOffered", True)
        ' Only the Wikipedia source is active, written as its enum number followed by a comma.
        Utils.GetPelbenorRegistry().CreateSubKey("Settings").SetValue("ActiveSources", CInt(RegisteredRetrieverClassesEnum.Wikipedia) & ",")
        StubServer.Use()
        ResetSingleton(GetType(RetrievalManager))
        Dim rm As RetrievalManager = RetrievalManager.Instance
        Try
            Look(rm, "one")
            Look(rm, "two")
            Look(rm, "three")
            rm.HistoryBack()
            Settle(rm)
            rm.HistoryBack()
            Settle(rm)
            Assert.Equal("one", rm.LastSearchedTerm)
            Assert.Equal("one", rm.frmPelbenor.tbTerm.Text)
            ' Going back from the first entry leaves the term at one.
            rm.HistoryBack()
            Assert.Equal("one", rm.LastSearchedTerm)
            rm.HistoryForward()
            Settle(rm)
            Assert.Equal("two", rm.LastSearchedTerm)
            ' Searching four from two drops three from the forward side, so Forward next stays on
            ' four.
            Look(rm, "four")
            rm.HistoryForward()
            Assert.Equal("four", rm.LastSearchedTerm)
            Look(rm, "four")
            ' Back gives two, not four, so repeating four added no second entry.
            rm.HistoryBack()
            Settle(rm)
            Assert.Equal("two", rm.LastSearchedTerm)
        Finally
            Settings.Instance.UseProxy = False
            Settings.Instance.InvalidateProxy()
        End Try
    End Sub

    <Fact>
    Public Sub ASizeFromTheWindowManagerLaysOutFullModeOnly()
        FreshRegistry()
        ResetSingleton(GetType(RetrievalManager))
        Dim frm As PelbenorForm = RetrievalManager.Instance.frmPelbenor
        frm.Show()
        frm.Size = New Drawing.Size(900, 700) ' as a maximize arrives under X11, after the form's own layout
        ' A 900 by 700 size leaves the browser 2 px narrower and 126 px shorter than the form in
        ' full mode.
        Assert.Equal(898, frm.Browser.Width)
        Assert.Equal(700 - 126, frm.Browser.Height)
        frm.GUIMode = PelbenorGuiMode.Limited
        frm.Height = 200
        Assert.Equal(10, frm.Browser.Top)
        frm.GUIMode = PelbenorGuiMode.Full
        ' Returning to full mode must bring back the 900 by 700 size set before the switch.
        Assert.Equal(New Drawing.Size(900, 700), frm.Size)
        frm.Hide()
        ResetSingleton(GetType(RetrievalManager))
    End Sub

    <Fact>
    Public Sub HidingThePopupEnablesTheTrayOpenItemAgain()
        FreshRegistry()
        Utils.GetPelbenorRegistry().CreateSubKey("Settings").SetValue("ShowSplashScreen", False)
        Utils.GetPelbenorRegistry().CreateSubKey("Settings").SetValue("EnableHotkeyTextCapture", False)
        ResetSingleton(GetType(RetrievalManager))
        Using main As New MainForm()
            main.Show() ' the tray form is open when the popup first loads
            Dim frm As PelbenorForm = RetrievalManager.Instance.frmPelbenor
            frm.Show()
            main.OpenToolStripMenuItem.Enabled = False ' as the popup's activation leaves it
            frm.Hide()
            Assert.True(main.OpenToolStripMenuItem.Enabled)
        End Using
        ResetSingleton(GetType(RetrievalManager))
    End Sub

    <Fact>
    Public Sub RestoreHeightAfterInviteCommandPutsBackTheHeightBeforeTheInvite()
        FreshRegistry()
        Dim frm As PelbenorForm = RetrievalManager.Instance.frmPelbenor
        frm.Show()
        frm.Hide()
        frm.Height = 300
        Dim manager As New InviteAFriendManager()
        manager.ResizeFormIfNeeded(frm)
        ' The height is changed by hand after ResizeFormIfNeeded, so the command must restore the
        ' 300 that call saw, not the current height.
        frm.Height = 630
        Utils.HandlePelbenorCmdProtocol("pelbenorcmd://restoreheightafterinvite/")
        Assert.Equal(300, frm.Height)
    End Sub

    <Fact>
    Public Sub InviteRetrieverShowsItsInviteOnEveryHundredthQueryOnly()
        FreshRegistry()
        Dim rm As RetrievalManager = RetrievalManager.Instance
        rm.EvtFavoritesFinished.Set()
        rm.EvtContinueRetrieval.Set()
        Dim got As New Collections.Concurrent.BlockingCollection(Of String)
        Dim retriever As New InviteAFriendRetriever()
        Dim results As New List(Of String)
        For Each n As Integer In {1, 100}
            Utils.GetPelbenorRegistry().CreateSubKey("Settings").SetValue("TotalNumQueries", n)
            ' The answer may come from another thread, so each one is taken from the blocking
            ' collection with a 5 s wait.
            retriever.AsyncGetDefinition("apple", rm.CurrentWorkerId, Function(d As String, id As String, more As Boolean, w As Integer, full As Boolean)
                                                                          got.Add(d & "|" & more)
                                                                          Return ""
                                                                      End Function)
            Dim result As String = Nothing
            Assert.True(got.TryTake(result, 5000))
            results.Add(result)
        Next
        ' Query 1 gives an empty definition with nothing more to come. Query 100 gives the invite
        ' script without an alert call.
        Assert.Equal("|False", results(0))
        Assert.Contains("invitebox.js", results(1))
        Assert.DoesNotContain("alert(", results(1))
    End Sub

    <Fact>
    Public Sub AUserCloseOnlyHidesThePopupAndAShutdownClosesIt()
        Dim frm As PelbenorForm = RetrievalManager.Instance.frmPelbenor
        Dim byUser As New FormClosingEventArgs(CloseReason.UserClosing, False)
        Dim byShutdown As New FormClosingEventArgs(CloseReason.WindowsShutDown, False)
        ' The private handler is called directly, so the form need not be shown for its Cancel
        ' choice to be read.
        CallPrivate(frm, "PelbenorForm_FormClosing", frm, byUser)
        CallPrivate(frm, "PelbenorForm_FormClosing", frm, byShutdown)
        ' A user close is cancelled, leaving the form to be hidden, while a shutdown lets it
        ' close.
        Assert.True(byUser.Cancel)
        Assert.False(byShutdown.Cancel)
    End Sub
End Class
