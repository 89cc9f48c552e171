Public Class PopupTests
    Private Sub Pump(ByVal ms As Integer)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(ms)
        While DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Private Sub Look(ByVal rm As RetrievalManager, ByVal term As String)
        rm.RetrieveAndDisplay(term)
        Pump(200)
    End Sub

    <Fact>
    Public Sub HistoryWalksBackAndForwardAndANewTermDropsTheForwardEntries()
        FreshRegistry()
        Utils.GetPelbenorRegistry().CreateSubKey("Settings").SetValue("RegistrationOffered", True)
        ResetSingleton(GetType(RetrievalManager))
        Dim rm As RetrievalManager = RetrievalManager.Instance
        Try
            Look(rm, "one")
            Look(rm, "two")
            Look(rm, "three")
            rm.HistoryBack()
            rm.HistoryBack()
            Assert.Equal("one", rm.LastSearchedTerm)
            Assert.Equal("one", rm.frmPelbenor.tbTerm.Text)
            rm.HistoryBack()
            Assert.Equal("one", rm.LastSearchedTerm)
            rm.HistoryForward()
            Assert.Equal("two", rm.LastSearchedTerm)
            Look(rm, "four")
            rm.HistoryForward()
            Assert.Equal("four", rm.LastSearchedTerm)
            Look(rm, "four")
            rm.HistoryBack()
            Assert.Equal("two", rm.LastSearchedTerm)
        Finally
            rm.CancelRetrieval()
            Pump(300)
        End Try
    End Sub

    <Fact>
    Public Sub RestoreHeightAfterInviteCommandPutsBackTheHeightBeforeTheInvite()
        FreshRegistry()
        Dim frm As PelbenorForm = RetrievalManager.Instance.frmPelbenor
        frm.Height = 300
        Dim manager As New InviteAFriendManager()
        manager.ResizeFormIfNeeded(frm)
        frm.Height = 630
        Utils.HandlePelbenorCmdProtocol("pelbenorcmd://restoreheightafterinvite/")
        Assert.Equal(300, frm.Height)
    End Sub
End Class
