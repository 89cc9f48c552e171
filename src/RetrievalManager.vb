Imports System.ComponentModel
Imports System.Reflection
Imports System.Threading
Imports System.Web, System.Web.HttpUtility

''' <summary>
''' Used as a single shared instance returned by Instance; all lookup state lives in its fields and
''' is reset at the start of each run.
''' </summary>
Public Class RetrievalManager
    'keeps track of the events that come from the custom DefinitionRetrieverBase
    'and child classes, collects definitions and displays the Pelbenor form
    Private _currentGUIMode As PelbenorGuiMode
    ''' <summary>
    ''' Set from the top-left corner of the captured rectangle; _showPelbenorForm compares it with
    ''' Cursor.Position to decide whether a LIMITED lookup is abandoned.
    ''' </summary>
    Private _startingMousePosition As Point

    ''' <summary>
    ''' Argument passed to RunWorkerAsync: a rectangle with X above 0 asks DoWork to capture text
    ''' there, and id is the worker id the run was started with.
    ''' </summary>
    Private Class WorkerParams
        Public rectCaptured As Rectangle
        Public id As Integer
    End Class

    ''' <summary>
    ''' In LIMITED mode DoWork starts no lookup when the new term equals this value.
    ''' </summary>
    Private _lastTerm As String = ""

    ''' <summary>
    ''' StartWorker replaces this object on each run, so this first instance only answers IsBusy
    ''' before the first lookup.
    ''' </summary>
    Private _worker As New BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}

    Private Shared _Instance As RetrievalManager

    'Term we are currently looking up, the word nest to the mouse,
    'or the term entered into the search form.
    Private _term As String
    ''' <summary>
    ''' Picks which placeholder retriever handles an empty term, whether the wait pictures show at
    ''' start, and is sent along with RegisterSearch.
    ''' </summary>
    Private _termInputWay As TermInputWay

    'references to the HTML form that displays the content
    Private _frmPelbenor As New PelbenorForm

    Private _collRetrievers As List(Of DefinitionRetrieverBase)  'List of definition retrievers: google, wikipedia, etc'
    ''' <summary>
    ''' Compared with _collRetrievers.Count and _maxRetrievers to decide when there is nothing more
    ''' to show, when to report not found and when the run is finished.
    ''' </summary>
    Private _finishedRetrieversCount As Integer 'number of retrievers that have completed
    ''' <summary>
    ''' Favorite definitions still expected in this run; once it empties, EvtFavoritesFinished is
    ''' set.
    ''' </summary>
    Private _collUnfinishedFavorites As List(Of FavoritesManager.FavoriteDefinition)

    'Can be either: results were found and displayed, or results were cached and displayed
    Private _bResultsFound As Boolean
    ''' <summary>
    ''' Becomes True with the first real definition (not the not-found message) shown in a run; this
    ''' marks the first result and controls expanding it.
    ''' </summary>
    Private _bResultsShown As Boolean
    Private _bFormShown As Boolean

    ''' <summary>
    ''' Screen rectangle of the browser control, computed in StartWorker and handed to the text
    ''' capturer.
    ''' </summary>
    Private _rectBrowser As Rectangle
    ''' <summary>
    ''' A fresh value from _Randomizer for each run; CancelRetrieval sets -1, which Random.Next
    ''' never returns, so every later callback is dropped.
    ''' </summary>
    Private _currentWorkerID As Integer
    ''' <summary>
    ''' Seeded with 0, so the same sequence of worker ids comes back in each process.
    ''' </summary>
    Private _Randomizer As New Random(0)


    Public ReadOnly Property CurrentWorkerId() As Integer
        Get
            Return _currentWorkerID
        End Get
    End Property

    Public Property FormShown() As Boolean
        Get
            Return _bFormShown
        End Get

        Set(ByVal value As Boolean)
            _bFormShown = value
        End Set
    End Property

    Private _dlgUnsupportedProgram As New dlgUnsupportedProgram
    Private _unsupportedProgramName As String
    ''' <summary>
    ''' Ordinal given to each counted definition; compared with _maxDefinitionsToShow to pause the
    ''' lookup after a batch.
    ''' </summary>
    Private _numDefinitionsShown As Integer
    Private _maxDefinitionsToShow As Integer
    ''' <summary>
    ''' Number of retrievers GetDefinitions may start before it waits; it grows by
    ''' RetrieversBatchSize each time the wait is released.
    ''' </summary>
    Private _maxRetrievers As Integer
    ''' <summary>
    ''' Keys built by IsInCurrBatch; cleared only when a new run starts, so duplicates are
    ''' suppressed within one run.
    ''' </summary>
    Private _definitionsRetrievedInCurrBatch As New Hashtable
    Private _bRegistrationDialogShown As Boolean
    Private _inviteAFriendManager As InviteAFriendManager

    Private _sessionHistory As New List(Of String)
    ''' <summary>
    ''' Index of the current entry in _sessionHistory; -1 means the history is empty.
    ''' </summary>
    Private _historyIndex As Integer = -1

    ''' <summary>
    ''' While unset, GetDefinitions waits at a batch boundary before starting more retrievers.
    ''' </summary>
    Private _evtMoreDefinitionsNeeded As New ManualResetEvent(False)
    ''' <summary>
    ''' While set, the lookup counts as working: the small wait picture stays on and the show-more
    ''' button stays hidden.
    ''' </summary>
    Private _evtContinueRetrieval As New ManualResetEvent(False)
    Private _evtFavoritesFinished As New ManualResetEvent(False)
    Private _evtRetrievalFinished As New ManualResetEvent(False)
    ''' <summary>
    ''' Set by the UI thread once the form has been painted for a new run; DoWork waits on it for at
    ''' most 100 ms.
    ''' </summary>
    Private _evtFormShownCanStartRetrieval As New ManualResetEvent(False)

    Public ReadOnly Property EvtMoreDefinitionsNeeded() As ManualResetEvent
        Get
            Return _evtMoreDefinitionsNeeded
        End Get
    End Property

    Public ReadOnly Property EvtContinueRetrieval() As ManualResetEvent
        Get
            Return _evtContinueRetrieval
        End Get
    End Property

    Public ReadOnly Property EvtFavoritesFinished() As ManualResetEvent
        Get
            Return _evtFavoritesFinished
        End Get
    End Property

    ''' <summary>
    ''' Test-and-set on one key; for retriever "wiki", language code "en" and term "New York" the
    ''' key is "wiki_en_new_york". The first call for a key records it and returns False, and any
    ''' later call in the same run returns True. The lock covers both Contains and Add, so two
    ''' threads cannot both find the key absent.
    ''' </summary>
    Public Function IsInCurrBatch(ByVal retriever As String, ByVal targetLocale As Pelbenor.Utils.Locale, ByVal term As String) As Boolean
        SyncLock GetType(DefinitionRetrieverBase)
            Dim sKey As String = retriever & "_" & targetLocale.LanguageCode & "_" & term.ToLower.Replace(" ", "_")
            If _definitionsRetrievedInCurrBatch.Contains(sKey) Then
                Log("definition found in curr batch: " & sKey)
                Return True
            Else
                _definitionsRetrievedInCurrBatch.Add(sKey, "")
                Log("definition not found in curr batch: " & sKey)
                Return False
            End If
        End SyncLock
    End Function

    ''' <summary>
    ''' Runs on the worker thread for each run started by StartWorker; it ends only after retrieval
    ''' finishes or is cancelled.
    ''' </summary>
    Private Sub worker_DoWork(ByVal sender As Object, ByVal param As DoWorkEventArgs)
        Log("in worker_DoWork")
        ' Resource strings read on this thread then follow the GUI language setting.
        System.Threading.Thread.CurrentThread.CurrentUICulture = Pelbenor.Settings.Instance().GUICulture

        Try
            Dim p As WorkerParams = param.Argument
            ' RetrieveAndDisplay passes an empty Rectangle whose X is 0, so a typed term is kept
            ' and no screen capture is made.
            If p.rectCaptured.X > 0 Then
                _term = TextCapturer.Instance().CaptureTextAtCursor(p.rectCaptured, _rectBrowser, _worker, _currentGUIMode)
                _termInputWay = TermInputWay.CapturedFromScreen
            End If

            ' Reported even for an empty term; the UI thread clears and shows the form and then
            ' sets _evtFormShownCanStartRetrieval.
            _worker.ReportProgress(ReportProgressStage.STARTED, "") 'a word was captured, start the progress bar/show the form

            ' In FULL mode a lookup always starts, even for an empty term; in LIMITED mode only a
            ' non-empty term that differs from _lastTerm starts one. For example, LIMITED with an
            ' empty term falls to the branch that hides the form.
            If (_term <> "" Or _currentGUIMode = PelbenorGuiMode.FULL) And (_term <> _lastTerm Or _currentGUIMode = PelbenorGuiMode.FULL) Then
                ' If the form has not been painted within 100 ms, retrieval starts anyway.
                _evtFormShownCanStartRetrieval.WaitOne(100) 'wait for the form to show or timeout

                GetDefinitions(_term, p.id) 'Send the request to retrieve definitions
                ' Keeps DoWork alive while callbacks still report progress; once DoWork returns
                ' the worker is complete, and ReportProgress on a completed BackgroundWorker
                ' throws InvalidOperationException.
                _evtRetrievalFinished.WaitOne() 'wait for all relevant retrievers to finish
            ElseIf _term = "" And _currentGUIMode = PelbenorGuiMode.LIMITED Then
                _worker.ReportProgress(ReportProgressStage.EMPTY_TERM_SELECTED, "") 'kill this one
            End If

            Log("exiting DoWork")

        Catch ex As Exception
            ' The exception is logged and not rethrown, so the worker completes without an error
            ' result.
            LogException(Me.GetType, MethodInfo.GetCurrentMethod, ex, True)
        End Try
    End Sub

    Public ReadOnly Property UnsupportedProgramName() As String
        Get
            Return _unsupportedProgramName
        End Get
    End Property

    ''' <summary>
    ''' Shows the dialog above other windows and gives it focus.
    ''' </summary>
    Private Sub _showUnsupportedProgramDialog()
        With dlgUnsupportedProgram
            .TopLevel = True
            .TopMost = True
            .Activate()
            .Show()
            .Focus()
        End With
    End Sub

    'This function gets called whenever a new partial/completed definition comes back from a retriever.
    'It calls the _worker object to paint the received definition on screen.
    'if hasMore=false, we count the number of finished retrievers. When it reached the number of total retrievers,
    'we know we're done.
    Public Function NewDefinitionCallback(ByVal sNewDefinition As String, ByVal sDefinitionId As String, _
                                           ByVal hasMore As Boolean, ByVal workerId As Integer, _
                                           Optional ByVal ShowFullHeight As Boolean = False) As String
        ' Locking on this shared type object makes all callbacks run one at a time, so counters,
        ' flags and event changes from different retriever threads do not interleave.
        SyncLock GetType(Microsoft.VisualBasic.Collection)
            Try
                Log("NewDefinitionCallBack called for: " & sDefinitionId & ". Worker: " & workerId & ", current ID: " & _currentWorkerID)
                ' A stale run's callback returns here before it can touch the new run's counters
                ' or display.
                If workerId <> _currentWorkerID Then
                    Log("NewDefinitionCallback: Worker changed. Exiting")
                    Return ""
                End If

                ' A call with hasMore False means that retriever is done, so it is counted exactly
                ' once per such call.
                If Not hasMore Then
                    SyncLock GetType(RetrievalManager)
                        Interlocked.Increment(_finishedRetrieversCount)
                        Log("RETRIEVER FINISHED: " & sDefinitionId & " total finished: " & _finishedRetrieversCount)
                    End SyncLock
                End If

                'Showing Definition
                Dim paramDefinition As New DisplayDefinitionParams
                paramDefinition.Definition = sNewDefinition
                paramDefinition.DefinitionId = sDefinitionId
                ' Starts as True and is cleared below once every retriever has finished.
                paramDefinition.MoreDefinitionsAvailable = True
                paramDefinition.ShowFullHeight = ShowFullHeight

                ' A 1 ms wait works as a non-blocking test of whether the lookup is still marked
                ' working.
                If _evtContinueRetrieval.WaitOne(1, False) Then
                    paramDefinition.Working = True
                Else
                    paramDefinition.Working = False
                End If

                Dim bInFavorites As Boolean = FavoritesManager.Instance.IsDefinitionInFavorites(sDefinitionId)

                ' Every arriving id may complete an expected favorite; the event is set on each
                ' call once the list is empty.
                _removeDefinitionFromUnfinishedFavorites(sDefinitionId)
                If _collUnfinishedFavorites.Count = 0 Then
                    Log("Setting favoritesFinished ")
                    _evtFavoritesFinished.Set()
                End If

                ' Stays True for the rest of the run once any non-empty definition has arrived.
                _bResultsFound = _bResultsFound Or (sNewDefinition.Length > 0)

                ' A favorite counts toward the batch even when its text is empty. Example with
                ' DefinitionBatchSize 5 and no favorites: the limit is 5, so the fifth counted
                ' definition moves it to 10. If results were found, both events are reset, which
                ' pauses the lookup until ShowMore sets them; otherwise the lookup keeps going.
                If sNewDefinition.Length > 0 Or bInFavorites Then
                    Interlocked.Increment(_numDefinitionsShown)
                    paramDefinition.DefinitionOrdinalNumber = _numDefinitionsShown
                    If _numDefinitionsShown >= _maxDefinitionsToShow Then
                        Log("Reached MaxDefinitions, num shown: " & _numDefinitionsShown)
                        _maxDefinitionsToShow = _numDefinitionsShown + Settings.Instance.DefinitionBatchSize
                        If _bResultsFound Then
                            _evtContinueRetrieval.Reset()
                            _evtMoreDefinitionsNeeded.Reset()
                            paramDefinition.Working = False
                        Else
                            _evtContinueRetrieval.Set()
                            _evtMoreDefinitionsNeeded.Set()
                            paramDefinition.Working = True
                        End If
                    End If
                End If

                ' With every retriever finished there is nothing left for the show-more button to
                ' fetch.
                If _finishedRetrieversCount = _collRetrievers.Count Then
                    paramDefinition.MoreDefinitionsAvailable = False
                End If

                ' Setting the event here releases GetDefinitions if it waits at a batch boundary,
                ' so the next batch of retrievers starts once as many have finished as were
                ' allowed to start.
                If _finishedRetrieversCount >= _maxRetrievers Or _finishedRetrieversCount >= _collRetrievers.Count Then
                    paramDefinition.Working = False
                    _evtMoreDefinitionsNeeded.Set() 'Just to be sure
                End If


                ' Without any result, the last finished retriever turns this callback into the
                ' localized not-found message, with the term HTML-encoded. A batch that finished
                ' empty instead sets both events, so the next batch is fetched without waiting for
                ' ShowMore.
                If Not _bResultsFound Then
                    If _finishedRetrieversCount >= _collRetrievers.Count Then
                        Log("Reporting notFound. FinishedRetrieversCount = " & _finishedRetrieversCount)
                        ServerCommunicator.Instance.ReportEvent(ServerCommunicator.EnumPelbenorEvents.NotFound, _term)
                        paramDefinition.Definition = "<div class='textdefinition' id='PelbenorNotFound'>" & String.Format(GetResourceManager.GetString("lblNotFound.Text"), HtmlEncode(_term)) & " </div>"
                        paramDefinition.DefinitionId = "PelbenorNotFound"
                        paramDefinition.Working = False
                    ElseIf _finishedRetrieversCount = _maxRetrievers And Not _bResultsFound Then
                        _evtContinueRetrieval.Set()
                        _evtMoreDefinitionsNeeded.Set()
                        paramDefinition.Working = True
                    End If
                End If

                Log("RETRIEVER COUNTS: Finished=" & _finishedRetrieversCount & ", Total= " & _collRetrievers.Count & ", Working = " & paramDefinition.Working)

                Try
                    ' Empty results are posted only when they complete the run or a retriever
                    ' batch, so they do not repaint the form for nothing.
                    If paramDefinition.Definition <> "" Or _finishedRetrieversCount = _collRetrievers.Count _
                         Or _finishedRetrieversCount = _maxRetrievers Then
                        _worker.ReportProgress(ReportProgressStage.DEFINITION_FINISHED, paramDefinition)
                    End If
                Catch SysEx As SystemException
                    LogException(Me.GetType, MethodInfo.GetCurrentMethod, SysEx, True) 'if there is an error, simply ignore the result
                End Try

            Catch Ex As Exception
                LogException(Me.GetType, MethodInfo.GetCurrentMethod, Ex, True)
            End Try
            ' Retrievers always get an empty string back.
            Return ""
        End SyncLock
    End Function

    ''' <summary>
    ''' Matches only a stored id equal to the lower-cased incoming id and removes at most one entry;
    ''' leaving right after Remove stops the loop before it reads the changed list again.
    ''' </summary>
    Private Sub _removeDefinitionFromUnfinishedFavorites(ByVal sDefinitionID As String)
        For Each def As FavoritesManager.FavoriteDefinition In _collUnfinishedFavorites
            If def.DefinitionID = sDefinitionID.ToLower Then
                _collUnfinishedFavorites.Remove(def)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and blocks between retriever batches; a callback, ShowMore or the
    ''' reset in a new run releases it.
    ''' </summary>
    Private Sub GetDefinitions(ByVal term As String, ByVal workerID As Integer)
        Log("In GetDefinitions, workerID: " & workerID)

        'call all the custom XYZDefinitionRetriever.AsyncGetDefinition() methods and listen to the
        'callbacks.

        Dim arrDefinitions As New Collection
        _finishedRetrieversCount = 0
        _bResultsFound = False

        ' A non-empty term uses the retrievers for the active search type, copied into a new list
        ' so sorting and adding do not touch the manager's collection.
        If term <> "" Then
            _collRetrievers = _chooseRetrieversByContentType()
        Else
            ' An empty term gets one placeholder retriever according to how the lookup began; any
            ' other input way leaves the list empty, and the empty-list message retriever is then
            ' added below.
            _collRetrievers.Clear()
            If _termInputWay = TermInputWay.CapturedFromScreen Or _termInputWay = TermInputWay.Typed Then
                _collRetrievers.Add(New EmptyTermMessageRetriever)
            ElseIf _termInputWay = TermInputWay.PelbenorOpenedFromMenu Then
                _collRetrievers.Add(New NullRetriever())
            End If
        End If

        'Add favorites to unfinished provider list
        _collUnfinishedFavorites = FavoritesManager.Instance.GetFavoriteDefsByRetrieverList(_collRetrievers)
        ' Example: with batch size 5, three favorites give a limit of 5 and seven favorites give
        ' 7, so all expected favorites fit in the first batch.
        _maxDefinitionsToShow = Math.Max(_collUnfinishedFavorites.Count, Settings.Instance.DefinitionBatchSize)

        ' Favorites were already gathered, so this message retriever has none.
        If _collRetrievers.Count = 0 Then
            _collRetrievers.Add(New EmptyRetrieversListmessageRetriever())
        End If

        'Check for internet connection, and display message in case of problems
        _performInternetCheck(workerID)
        ' Without a connection every retriever already counts as finished, so none is started.
        If _finishedRetrieversCount = _collRetrievers.Count Then Exit Sub

        ' Counts retrievers started in this run.
        Dim retrieverCount As Integer = 0
        ' Example: with RetrieversBatchSize 3 and five retrievers holding favorites, all five
        ' start before the first wait.
        _maxRetrievers = Math.Max(Settings.Instance.RetrieversBatchSize, FavoritesManager.Instance.SelectRetrieversWithFavorites(_collRetrievers).Count)

        ' With no favorites expected the event is set at once.
        If _collUnfinishedFavorites.Count = 0 Then
            _evtFavoritesFinished.Set()
        End If

        ' The comparer ranks a favorite retriever before a non-favorite one, on either side, and
        ' treats every other pair as equal.
        _collRetrievers.Sort(Function(l As DefinitionRetrieverBase, r As DefinitionRetrieverBase) If(l.IsFavorite = r.IsFavorite, 0, If(l.IsFavorite, -1, 1)))

        ' The search is registered before any retriever starts.
        ServerCommunicator.Instance.RegisterSearch(term, _getActiveSearchType(), _termInputWay)

        ' The id passed here is what NewDefinitionCallback compares with _currentWorkerID.
        For Each retriever As IDefinitionRetriever In _collRetrievers
            Log("Starting retriever " & retrieverCount)
            retriever.AsyncGetDefinition(term, workerID, AddressOf NewDefinitionCallback)
            Application.DoEvents()
            Interlocked.Increment(retrieverCount)
            ' Example with batch size 3 and 7 retrievers: the loop waits after the 3rd and after
            ' the 6th, each release adding 3 to the limit, and it never waits after the 7th
            ' because the count then equals the total.
            If retrieverCount >= _maxRetrievers And retrieverCount < _collRetrievers.Count Then
                Log("Reached max retrievers: " & retrieverCount & ". Waiting for MoreDefsNeeded event")
                _evtMoreDefinitionsNeeded.WaitOne()
                ' A new run wakes this one too: it leaves the new run's limit alone.
                If workerID <> _currentWorkerID Then Exit Sub
                _maxRetrievers += Settings.Instance.RetrieversBatchSize
            End If
        Next

        ' Reached only after every retriever has been started.
        TrimMemory()
    End Sub

    ''' <summary>
    ''' Runs the connection check synchronously; an empty second element of its result means the
    ''' connection is fine.
    ''' </summary>
    Private Sub _performInternetCheck(ByVal workerID As Integer)
        Dim internetCheckRet As New InternetCheckRetriever
        Dim getParams As GetDefinitionParams
        Dim errMessage As String = CStr(internetCheckRet.GetDefinitions(getParams)(1))

        If errMessage = "" Then
            Return
        End If

        ' On a connection error, every retriever counts as finished and the display limit drops to
        ' 1. The error's callback then reports the end of retrieval without counting another
        ' finished retriever, and no favorites are waited for.
        _finishedRetrieversCount = _collRetrievers.Count
        _maxDefinitionsToShow = 1
        _collUnfinishedFavorites.Clear()

        Dim paramDefinition As New DisplayDefinitionParams
        paramDefinition.Definition = errMessage
        paramDefinition.DefinitionId = TypeName(internetCheckRet)
        paramDefinition.MoreDefinitionsAvailable = False
        paramDefinition.Working = False
        paramDefinition.ShowFullHeight = False


        ' Only FULL mode posts the error text, passing hasMore True and full height; in LIMITED
        ' mode nothing is posted.
        If _currentGUIMode = PelbenorGuiMode.FULL Then
            NewDefinitionCallback(paramDefinition.Definition, paramDefinition.DefinitionId, True, workerID, True)
        End If

    End Sub

    Private Function _getActiveSearchType() As EnumRetrieverContentTypes
        Return _frmPelbenor.ActiveSearchType
    End Function

    ''' <summary>
    ''' Copies the manager's retrievers for the search type chosen on the form.
    ''' </summary>
    Private Function _chooseRetrieversByContentType() As List(Of DefinitionRetrieverBase)
        Return New List(Of DefinitionRetrieverBase)(RetrieversManager.Instance().GetRetrieversByType(_getActiveSearchType))
    End Function

#Region "Asynchronous results retrieval handlers"
    ''' <summary>
    ''' Only logs; results are shown from ProgressChanged.
    ''' </summary>
    Private Sub worker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Log("in worker_RunWorkerCompleted")
    End Sub

    ''' <summary>
    ''' Runs on the thread that started the worker and performs every form change of a run.
    ''' </summary>
    Private Sub worker_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        Log("in worker_ProgressChanged")
        Select Case e.ProgressPercentage
            ' UserState carries the program name later read through UnsupportedProgramName.
            Case ReportProgressStage.UNSUPPORTED_CONTENT_TYPE
                _unsupportedProgramName = e.UserState
                _showUnsupportedProgramDialog()

            ' Clears the page, builds the new one and makes the form opaque again, since
            ' StartWorker may have set Opacity to 0, then releases the wait in DoWork.
            Case ReportProgressStage.STARTED
                _frmPelbenor.Browser.DocumentText = ""
                _showPelbenorForm(PelbenorFormState.START_RETRIEVAL, New DisplayDefinitionParams)
                _frmPelbenor.Opacity = 1
                Application.DoEvents()
                _evtFormShownCanStartRetrieval.Set()

            ' UserState carries the captured term; Nothing is ignored.
            Case ReportProgressStage.WORD_CAPTURED
                If e.UserState Is Nothing Then
                    Exit Sub
                End If

                _term = e.UserState.ToString()
                _showPelbenorForm(PelbenorFormState.WORD_CAPTURED, New DisplayDefinitionParams)

                If _term = "" Then
                    Exit Sub
                End If

            ' After painting, the registration dialog may appear modally; the run counts as
            ' finished only when every retriever has finished, which releases DoWork.
            Case ReportProgressStage.DEFINITION_FINISHED
                If e.UserState Is Nothing Then
                    Exit Sub
                End If

                Dim def As DisplayDefinitionParams = e.UserState
                _showPelbenorForm(PelbenorFormState.NEW_DEFINITION, def)
                _showRegistrationFormIfNeeded()

                If _finishedRetrieversCount = _collRetrievers.Count Then
                    _evtRetrievalFinished.Set()
                End If

            ' A LIMITED lookup with no term clears and hides the form.
            Case ReportProgressStage.EMPTY_TERM_SELECTED
                _frmPelbenor.Browser.DocumentText = ""
                _frmPelbenor.Hide()
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Does a step that depends on the state, then a shared step that shows the form, focuses the
    ''' term box, or cancels a LIMITED lookup.
    ''' </summary>
    Private Sub _showPelbenorForm(ByVal state As PelbenorFormState, ByVal displayParams As DisplayDefinitionParams)
        Select Case state
            Case PelbenorFormState.START_RETRIEVAL
                ' The page is built before OpenNew so it is ready to load at once.
                Dim s As String = _buildHTMLBody()
                Application.DoEvents()

                If _termInputWay = TermInputWay.Typed Then
                    _frmPelbenor.WaitPicture.Visible = True
                    _frmPelbenor.SmallWaitPicture.Visible = True
                End If

                _frmPelbenor.Browser.Document.OpenNew(True)
                _frmPelbenor.Browser.DocumentText = s
                ' Spins until the browser has parsed a body with text, so later InvokeScript calls
                ' find the page's scripts.
                While _frmPelbenor.Browser.Document.Body Is Nothing OrElse _frmPelbenor.Browser.Document.Body.OuterText = ""
                    System.Windows.Forms.Application.DoEvents()
                End While

                ' Runs only after the page has loaded, in this START_RETRIEVAL step.
                _inviteAFriendManager.ResizeFormIfNeeded(_frmPelbenor)

            Case PelbenorFormState.CONTINUE_RETRIEVAL
                _frmPelbenor.SmallWaitPicture.Visible = True

            Case PelbenorFormState.WORD_CAPTURED
                Log("PelbenorForm set focus in WORD_CAPTURED")
                _frmPelbenor.Focus()
                If _term.Trim = "" Then
                    _frmPelbenor.WaitPicture.Visible = False
                    _frmPelbenor.SmallWaitPicture.Visible = False
                Else
                    _frmPelbenor.WaitPicture.Visible = True
                    _frmPelbenor.SmallWaitPicture.Visible = True
                    AddTermToHistory(_term)
                End If

                _frmPelbenor.tbTerm.Text = _term
                _frmPelbenor.pbCaptureProgress.Visible = False
                _frmPelbenor.Activate()
                Application.DoEvents()

            Case PelbenorFormState.NEW_DEFINITION
                _showNewDefinition(displayParams)

            Case PelbenorFormState.END_RETRIEVAL
                _frmPelbenor.SmallWaitPicture.Visible = False
                _frmPelbenor.WaitPicture.Visible = False
        End Select

        ' The shared step runs for a real definition, or in FULL mode for any state; a not-found
        ' message alone does not show the form in LIMITED mode.
        If ((displayParams.Definition <> "") And (displayParams.DefinitionId <> "PelbenorNotFound")) _
            Or _currentGUIMode = PelbenorGuiMode.FULL Then

            'In limited mode, if the mouse moved before FIRST result appeared, show nothing
            If _currentGUIMode = PelbenorGuiMode.LIMITED And Not _bResultsShown And _startingMousePosition <> Cursor.Position Then
                Log("Mouse Moved Before Showing in Limited Mode. Cancelling")
                _worker.CancelAsync()
            Else

                'Display Form - only if first result
                Dim bFirstResult As Boolean = False
                ' bFirstResult is True only for the first real definition of a run, since
                ' StartWorker resets _bResultsShown.
                If ((displayParams.Definition <> "") And (displayParams.DefinitionId <> "PelbenorNotFound")) Then
                    If Not _bResultsShown Then
                        bFirstResult = True
                    End If
                    _bResultsShown = True
                End If

                _frmPelbenor.LimitedModeStartingPosition = _startingMousePosition
                Log("_bFormShown: " & _bFormShown & ", _bFirstResult: " & bFirstResult)
                ' The form is shown and activated once per run, and again when its first result
                ' arrives.
                If Not _bFormShown Or bFirstResult Then
                    _frmPelbenor.GUIMode = _currentGUIMode
                    _frmPelbenor.Show()
                    _frmPelbenor.Activate()
                    _bFormShown = True
                End If

                ' Selecting the text means the next typed word replaces the term.
                If Not _frmPelbenor.tbTerm.Focused Then
                    _frmPelbenor.tbTerm.SelectAll()
                    _frmPelbenor.tbTerm.Focus()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the empty page: definitions are added later into maindiv by the addDefinition script,
    ''' and the style sheet and scripts load from WebRootPath.
    ''' </summary>
    Private Function _buildHTMLBody() As String
        Dim retStr As String

        retStr = "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.1//EN"" ""http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd"">"

        retStr &= "<body width=99.99%>"

        retStr &= "<LINK REL=StyleSheet HREF='" & WebRootPath & "\pelbenor.css' TITLE='Contemporary' TYPE='text/css'>  "
        retStr &= "<script type='text/javascript' src='" & WebRootPath & "\jquery.js'></script>"
        retStr &= "<script type='text/javascript' src='" & WebRootPath & "\htmlEncode.js'></script>"
        retStr &= "<script type='text/javascript' src='" & WebRootPath & "\jquery.truncator.js'></script>"
        retStr &= "<script> jQuery.noConflict(); </script>"
        retStr &= "<script type='text/javascript' src='" & WebRootPath & "\pelbenor.js'></script>"

        retStr &= "<body>"
        retStr &= "<div id='maindiv'>"
        retStr &= "</div>"

        retStr &= "<div id='ShowMore' style='visibility:hidden;font-family:'Tahoma'><h4><a href='javascript:showMore()'>" _
                    & GetResourceManager.GetString("lblGiveMeMore.Text") & "</a></h4></div>"

        retStr &= _inviteAFriendManager.GetInviteScriptIfNeeded()

        ' Adds hidden share-button blocks numbered 1 to NumPreCreatedShareButtons; block i holds a
        ' textarea whose id the script's defaultContent parameter names, so with 2 the ids end in
        ' 1 and 2.
        For i As Integer = 1 To Settings.Instance.NumPreCreatedShareButtons
            retStr &= "<div id ='gigya" & i & "' style='visibility:hidden;float:right;overflow:hidden;height:1px;padding:1px'>"
            retStr &= "<script src=""http://cdn.gigya.com/wildfire/JS/WFButtonv2.js?" _
                    & "useFacebookMystuff=false&defaultContent=gigyatextarea" & i _
                    & "&module=post&widgetTitle=Check%20this%20out" _
                    & "&partner=GIGYA_PARTNER_ID&b=click&btnurl=" & WebRootPath & "%2Fimg%2Fshare.gif"">" _
                    & "</script>"
            retStr &= "</div>"
            retStr &= "<div id ='gigyatextareadiv" & i & "' style='visibility:hidden;float:right;overflow:hidden;height:1px;padding:1px'>"
            retStr &= "<textarea id='gigyatextarea" & i & "' style='visibility:hidden'></textarea>"
            retStr &= "</div>"
        Next

        retStr &= "</body>"

        Return retStr
    End Function

#Region "Code to actually paint stuff in third party browser"
    ''' <summary>
    ''' Calls the page scripts in order: addDefinition, saveRealHeight, the not-found hide, then
    ''' showMoreButton. Later calls reuse the first slots of the same five-element array.
    ''' </summary>
    Private Sub _showNewDefinition(ByVal definitionDisplayParams As DisplayDefinitionParams)
        Log("ShowNewDefinition for: " & definitionDisplayParams.DefinitionId)

        _frmPelbenor.SmallWaitPicture.Visible = definitionDisplayParams.Working
        Dim oParams() As Object = {"", "", "", "", ""} ' Mono's InvokeScript fails on Nothing arguments
        Dim nHeight As Integer

        ' An empty definition changes only the wait picture and the show-more button.
        If definitionDisplayParams.Definition.Length > 0 Then
            _frmPelbenor.WaitPicture.Visible = False
            ' Waits until the page body exists before calling its scripts.
            While _frmPelbenor.Browser.Document.Body Is Nothing
                Application.DoEvents()
            End While

            oParams(0) = definitionDisplayParams.Definition
            oParams(1) = New String(definitionDisplayParams.DefinitionId)
            oParams(2) = definitionDisplayParams.DefinitionOrdinalNumber.ToString
            oParams(3) = GetResourceManager.GetString("lblMoreLink.Text")
            oParams(4) = GetResourceManager.GetString("lblLessLink.Text")

            _frmPelbenor.Browser.Document.InvokeScript("addDefinition", oParams)
            oParams(0) = New String(definitionDisplayParams.DefinitionId)
            ' _showPelbenorForm sets _bResultsShown only after this runs, so the first real
            ' definition still sees False and is expanded when ExpandFirstDefinition is on. -1
            ' asks for full height; other definitions get 66.
            If definitionDisplayParams.ShowFullHeight Or ((Not _bResultsShown) And Settings.Instance.ExpandFirstDefinition) Then
                nHeight = -1 'full height
            Else
                nHeight = 66
            End If

            oParams(1) = nHeight
            Log("Calling saveRealHeight for :" & oParams(0).ToString)
            _frmPelbenor.Browser.Document.InvokeScript("saveRealHeight", oParams)
            ' Once a real definition arrives, any not-found block already on the page is hidden.
            If definitionDisplayParams.Definition.Length > 0 And Not definitionDisplayParams.Definition.Contains("PelbenorNotFound") Then
                oParams(0) = "PelbenorNotFound"
                oParams(1) = False
                _frmPelbenor.Browser.Document.InvokeScript("showDiv", oParams)
            End If
        End If

        ' The button appears only when more retrievers remain and the lookup is paused.
        oParams(0) = definitionDisplayParams.MoreDefinitionsAvailable And Not definitionDisplayParams.Working
        _frmPelbenor.Browser.Document.InvokeScript("showMoreButton", oParams)

    End Sub
#End Region

#Region "Retrieval Methods"

    'Initiates a new thread to retrieve a new batch of definitions
    Private Sub StartWorker(ByVal r As Rectangle)

        ' Order matters: a new worker, cleared counters and events, a new invite manager, the
        ' browser's screen rectangle, then a new worker id, all before the worker starts.
        _initWorkerObject()
        _initRetrievalCountersAndEvents()
        _inviteAFriendManager = New InviteAFriendManager()

        With _frmPelbenor
            _rectBrowser = .RectangleToScreen(New Rectangle(.Browser.Left, .Browser.Top, .Browser.Width, .Browser.Height))
        End With

        ' With no active form the form stays invisible until STARTED sets Opacity to 1.
        If Form.ActiveForm Is Nothing Then
            _frmPelbenor.Opacity = 0
        End If

        ' Changing the id before the worker starts means callbacks of the previous run are dropped
        ' from this point on.
        _currentWorkerID = _Randomizer.Next()
        Log("Changed currentWorkerID to: " & _currentWorkerID)

        Dim p As New WorkerParams
        p.rectCaptured = r
        p.id = _currentWorkerID

        _worker.RunWorkerAsync(p)
    End Sub

    ''' <summary>
    ''' The event objects themselves are reused, because retrievers reach them through the public
    ''' properties.
    ''' </summary>
    Private Sub _initRetrievalCountersAndEvents()
        _definitionsRetrievedInCurrBatch.Clear()
        _collUnfinishedFavorites = New List(Of FavoritesManager.FavoriteDefinition)
        _collRetrievers = New List(Of DefinitionRetrieverBase)
        _numDefinitionsShown = 0

        ' The new run starts marked as working.
        _evtContinueRetrieval.Set()
        ' Each Set before Reset gives any thread of the previous run waiting on that event a
        ' chance to be released; afterwards the event is unset.
        _evtMoreDefinitionsNeeded.Set()
        _evtMoreDefinitionsNeeded.Reset()

        ' DoWork waits for the new run's STARTED step, up to its 100 ms limit.
        _evtFormShownCanStartRetrieval.Reset()

        _evtFavoritesFinished.Set()
        _evtFavoritesFinished.Reset()

        _evtRetrievalFinished.Set()
        _evtRetrievalFinished.Reset()

        _bResultsShown = False
        _bResultsFound = False
        _bFormShown = False
    End Sub

    'Creates a new worker object and hooks up its events
    Private Sub _initWorkerObject()
        ' A new worker per run, with the same three handlers, progress reports and cancellation
        ' enabled.
        _worker = New BackgroundWorker
        AddHandler _worker.DoWork, AddressOf worker_DoWork
        AddHandler _worker.ProgressChanged, AddressOf worker_ProgressChanged
        AddHandler _worker.RunWorkerCompleted, AddressOf worker_RunWorkerCompleted
        _worker.WorkerReportsProgress = True
        _worker.WorkerSupportsCancellation = True
    End Sub

    Public ReadOnly Property frmPelbenor() As Pelbenor.PelbenorForm
        Get
            Return _frmPelbenor
        End Get
    End Property

    Private Sub New()
        'do nothing: This is now a singleton.
    End Sub

    'checks if the term is iamong the favorites
    Public Function IsInFavorites(ByVal sDefinitionID As String) As Boolean
        Return FavoritesManager.Instance().IsDefinitionInFavorites(sDefinitionID)
    End Function

    ''' <summary>
    ''' Creates the instance on first use; if the constructor throws, the exception is logged and
    ''' Nothing is returned.
    ''' </summary>
    Public Shared Function Instance() As RetrievalManager
        If _Instance Is Nothing Then
            Try
                _Instance = New RetrievalManager
            Catch ex As Exception
                LogException(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType, System.Reflection.MethodInfo.GetCurrentMethod, ex, True)
            End Try
        End If
        Return _Instance
    End Function

    Public Sub CaptureRetrieveAndDisplay(ByVal r As Rectangle, ByVal GUIMode As PelbenorGuiMode)
        ' The rectangle's corner becomes the starting mouse position, and the term is cleared so
        ' DoWork fills it from the screen capture.
        _currentGUIMode = GUIMode
        _startingMousePosition.X = r.X
        _startingMousePosition.Y = r.Y

        _term = ""
        _frmPelbenor.ClearCachedResults()
        _frmPelbenor.pbCaptureProgress.Visible = True

        StartWorker(r)
    End Sub
    Public Sub RetrieveAndDisplay(ByVal term As String)
        _currentGUIMode = PelbenorGuiMode.FULL 'always showing GUI if term is entered by hand

        ' A busy worker is only logged; StartWorker makes a new one and the old run's callbacks
        ' are dropped by worker id.
        If _worker.IsBusy Then
            Log("Worker busy in RetrieveAndDisplay")
        End If

        _frmPelbenor.pbCaptureProgress.Visible = False
        _term = term
        ' The term enters the history before the lookup starts.
        AddTermToHistory(_term)
        _frmPelbenor.tbTerm.Text = _term
        _termInputWay = TermInputWay.Typed

        StartWorker(Nothing)
    End Sub


    ''' <summary>
    ''' Opens the form empty without starting a lookup; turning TopMost on and off brings it to the
    ''' front without keeping it above other windows.
    ''' </summary>
    Public Sub ActivatePelbenorWindow()
        _termInputWay = TermInputWay.PelbenorOpenedFromMenu
        _term = ""
        _frmPelbenor.GUIMode = PelbenorGuiMode.FULL
        _frmPelbenor.Show()
        _frmPelbenor.SmallWaitPicture.Visible = False
        _frmPelbenor.pbCaptureProgress.Visible = False
        _frmPelbenor.WaitPicture.Visible = False
        _frmPelbenor.Focus()
        _frmPelbenor.Activate()
        _frmPelbenor.TopMost = True
        _frmPelbenor.TopMost = False
        _frmPelbenor.Opacity = 1
    End Sub

    Private Sub AddTermToHistory(ByVal term As String)
        ' Adding the current term again leaves the history unchanged. Otherwise the term goes
        ' right after the current entry and later entries are removed: with [a,b,c] at index 1,
        ' adding d gives index 2, [a,b,d,c], then a removal of 4-1-2=1 entry leaves [a,b,d].
        If _historyIndex > -1 AndAlso term = _sessionHistory(_historyIndex) Then Exit Sub
        Interlocked.Increment(_historyIndex)
        _sessionHistory.Insert(_historyIndex, _term)
        _sessionHistory.RemoveRange(_historyIndex + 1, _sessionHistory.Count - 1 - _historyIndex)
    End Sub

    ''' <summary>
    ''' RetrieveAndDisplay then adds the same term, which equals the entry at the new index, so
    ''' going back leaves the history unchanged.
    ''' </summary>
    Public Sub HistoryBack()
        If _historyIndex > 0 Then
            Interlocked.Decrement(_historyIndex)
            RetrieveAndDisplay(_sessionHistory(_historyIndex))
        End If
    End Sub

    Public Function LastSearchedTerm() As String
        If _historyIndex >= 0 Then
            Return _sessionHistory(_historyIndex)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Like HistoryBack, the re-added term matches the current entry, so the forward entries are
    ''' kept.
    ''' </summary>
    Public Sub HistoryForward()
        If _historyIndex < _sessionHistory.Count - 1 Then
            Interlocked.Increment(_historyIndex)
            RetrieveAndDisplay(_sessionHistory(_historyIndex))
        End If
    End Sub

    ''' <summary>
    ''' Releases GetDefinitions from its batch wait and marks the lookup working, so more retrievers
    ''' start and the wait picture shows.
    ''' </summary>
    Public Sub ShowMore()
        EvtContinueRetrieval.Set()
        EvtMoreDefinitionsNeeded.Set()
        _frmPelbenor.SmallWaitPicture.Visible = True
        _showPelbenorForm(PelbenorFormState.CONTINUE_RETRIEVAL, New DisplayDefinitionParams)
    End Sub

    ''' <summary>
    ''' True only while the worker runs and the lookup is still marked working; a paused lookup
    ''' counts as not busy.
    ''' </summary>
    Public Function IsBusy() As Boolean
        Return _worker.IsBusy() And _evtContinueRetrieval.WaitOne(1, False)
    End Function

    Public ReadOnly Property ContentAreaWidth()
        Get
            Return _frmPelbenor.Browser.Width - 19 'scrollbar width
        End Get
    End Property

    Public ReadOnly Property ContentAreaHeight()
        Get
            Return _frmPelbenor.Browser.Height
        End Get
    End Property

    ''' <summary>
    ''' Setting -1 drops every later callback of the current run, and setting the event lets DoWork
    ''' return.
    ''' </summary>
    Public Sub CancelRetrieval()
        _frmPelbenor.SmallWaitPicture.Visible = False
        _frmPelbenor.WaitPicture.Visible = False
        _currentWorkerID = -1
        _evtRetrievalFinished.Set()
    End Sub

    ''' <summary>
    ''' Shows the registration form modally at most once per instance, and only if the setting says
    ''' it was not offered yet; returns whether it was shown.
    ''' </summary>
    Private Function _showRegistrationFormIfNeeded() As Boolean
        If _bRegistrationDialogShown Then Return False 'show form only once

        Dim bDisplayed As Boolean = False
        If Not Settings.Instance.RegistrationOffered Then
            _bRegistrationDialogShown = True
            Dim frmRegistration As New RegistrationForm
            frmRegistration.ShowDialog()
            bDisplayed = True
            Settings.Instance.RegistrationOffered = True
        End If
        Return bDisplayed
    End Function

#End Region

End Class
