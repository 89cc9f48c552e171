Imports System
Imports System.Text
Imports mshtml
Imports System.Runtime.InteropServices
Imports System.Threading
Imports TextGRABSDKLib
Imports System.ComponentModel
Imports System.Net
Imports System.IO

Public Class MainForm

#Region "Variables"

    Private Const UPGRADE_INSTALLER_FILENAME As String = "PelbenorSetup.msi"

    ''' <summary>
    ''' Not read or written anywhere in the code shown here.
    ''' </summary>
    Private _bControlState As Boolean = False

    ''' <summary>
    ''' Cleared by CtrlPressTimer_Tick, so once set it stays set only until that timer next ticks.
    ''' </summary>
    Private _bControlKeyPressedOnce As Boolean = False
    Private _bMouseIdle As Boolean = True
    Private _bCancelMouseUp As Boolean = False
    ''' <summary>
    ''' Starts as False, so the first call to ToggleLimitedGuiMode turns the mode on.
    ''' </summary>
    Private _bEnableLimitedGuiMode As Boolean
    ''' <summary>
    ''' Set at the start of EndPelbenor. MainForm_FormClosed checks it, so the Close call inside
    ''' EndPelbenor does not start the shutdown a second time.
    ''' </summary>
    Private _bClosingSequenceInitiated As Boolean = False

    Private _term As String

    ''' <summary>
    ''' RetrievalTimer_Tick passes these coordinates to RetrievalManager when it starts a capture.
    ''' </summary>
    Private _lastMouseCoords As Drawing.Rectangle
    Private _frmSplash As PelbenorSplashScreen

    Dim definitions As Collection = New Collection

#End Region

#Region "DLLImporting"
    ''' <summary>
    ''' GWL_EXSTYLE (-20) is the Win32 index for reading or writing a window's extended style.
    ''' WS_EX_TOOLWINDOW keeps a window off the taskbar and Alt+Tab. WS_EX_TOPMOST keeps it above
    ''' non-topmost windows.
    ''' </summary>
    Private Const GWL_EXSTYLE As Integer = -20
    Private Const WS_EX_TOOLWINDOW As Integer = &H80
    Private Const WS_EX_APPWINDOW As Integer = &H40000
    Private WS_POPUP As Integer = &H80000000
    Private Const WS_EX_TOPMOST As Integer = &H8

    ''' <summary>
    ''' Returns the handle of the window under the given screen point, or zero when there is no
    ''' window there.
    ''' </summary>
    Public Declare Function WindowFromPoint Lib "user32.dll" (ByVal xPoint As Integer, ByVal yPoint As Integer) As Integer
    Public Declare Function SetWindowLong Lib "user32.dll" Alias "SetWindowLongA" (ByVal hwnd As Long, ByVal nIndex As Long, ByVal value As Long) As Long
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Long, ByVal nIndex As Long) As Long
#End Region

#Region "Object Creation"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

#End Region

#Region "Pelbenor Creation Code"

    ''' <summary>
    ''' Replaces the base style and extended style instead of OR-ing into them. The native window is
    ''' created as a borderless popup that is topmost and left off the taskbar.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.Style = WS_POPUP
            cp.ExStyle = WS_EX_TOOLWINDOW Or WS_EX_TOPMOST
            Return cp
        End Get
    End Property
    ''' <summary>
    ''' These are static SystemEvents, so they reach this form even while it is hidden. On logoff or
    ''' shutdown, each one ends up in EndPelbenor, which saves settings before the process goes
    ''' away. Thread shutdown is sent to the same handler as session end.
    ''' </summary>
    Private Sub _registerSystemEvents()
        Utils.Log("Registering System Events")

        AddHandler Microsoft.Win32.SystemEvents.SessionEnding, AddressOf Me.OnSessionEnding
        AddHandler Microsoft.Win32.SystemEvents.SessionEnded, AddressOf Me.OnSessionEnded
        AddHandler Microsoft.Win32.SystemEvents.EventsThreadShutdown, AddressOf Me.OnSessionEnded
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub
    ''' <summary>
    ''' The order of steps matters. The menu's Checked state is set before ApplyGUILanguage
    ''' reformats the menu texts. Hotkey monitoring is switched on from the same saved setting.
    ''' System events are hooked before the upgrade timer starts its first check.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Utils.Log("----------------- Starting Pelbenor ---------------------------")


        Dim ret As RetrievalManager = RetrievalManager.Instance()
        ToolbarInstaller.InstallToolbarsIfNeeded()
        Utils.Log("After retrievalmanager.Instance")
        Dim f As New ResourcesForm()
        Utils.Log("Created ResourceForm")

        _showSplashScreenIfNeeded()

        EnableCaptureMenuItem.Checked = Settings.Instance.EnableHotkeyTextCapture
        ApplyGUILanguage()

        HotKeyTextCaptureMonitor.Instance.EnableMonitoring(Settings.Instance.EnableHotkeyTextCapture)
        _registerSystemEvents()

        UpgradeCheckTimer.Start()
    End Sub


#End Region

#Region "Event Handling"
    ''' <summary>
    ''' Shutdown runs in this order. First the flag is set, so FormClosed will not call back in.
    ''' Next, settings are saved while every object is still alive, then any running retrieval is
    ''' cancelled and the worker pool is stopped. After that comes Close, and finally the End
    ''' statement ends the process at once.
    ''' </summary>
    Public Sub EndPelbenor()
        _bClosingSequenceInitiated = True

        Settings.Instance.SaveSettings()

        RetrievalManager.Instance.CancelRetrieval()

        Utils.ThreadPool.Shutdown()

        ' Hiding the icon before the process ends keeps a stale icon from staying in the
        ' notification area until the mouse passes over it.
        TaskbarNotificationIcon.Visible = False
        Close()

        End
    End Sub

    ''' <summary>
    ''' Runs on every close. If the close did not come from EndPelbenor, the flag is still False and
    ''' the full shutdown runs from here.
    ''' </summary>
    Private Sub MainForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Utils.Log("Main form closed. Ending program.")

        If (Not _bClosingSequenceInitiated) Then
            _bClosingSequenceInitiated = True
            EndPelbenor()
        End If
    End Sub

    Public Sub OnSessionEnded(ByVal sender As Object, ByVal e As Microsoft.Win32.SessionEndedEventArgs)
        Utils.Log("MainForm.OnSessionEnded - calling EndPelbenor")
        EndPelbenor()
    End Sub
    Public Sub OnSessionEnding(ByVal sender As Object, ByVal e As Microsoft.Win32.SessionEndingEventArgs)
        Utils.Log("MainForm.OnSessionEnding - calling EndPelbenor")
        EndPelbenor()
    End Sub

    ''' <summary>
    ''' A launch with any arguments counts as a protocol activation, so no splash is shown.
    ''' Otherwise the splash appears only if the setting asks for it, and SplashTimer closes it
    ''' later.
    ''' </summary>
    Private Sub _showSplashScreenIfNeeded()

        If _handleCommandLine() Then Exit Sub

        If (Settings.Instance.ShowSplashScreen) Then
            _frmSplash = New PelbenorSplashScreen
            _frmSplash.Show()
            SplashTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' The timer is stopped after the first tick, so the splash is closed only once.
    ''' </summary>
    Private Sub SplashTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplashTimer.Tick
        _frmSplash.Close()
        SplashTimer.Stop()
    End Sub

    Private Function _handleCommandLine() As Boolean
        Dim commandLine As String() = System.Environment.GetCommandLineArgs()
        If (commandLine.Length > 1) Then
            If commandLine(1).ToLower().StartsWith("pelbenor://") Then
                Utils.HandlePelbenorProtocol(commandLine(1))
            ElseIf commandLine(1).ToLower().StartsWith("pelbenorcmd://") Then
                Utils.HandlePelbenorCmdProtocol(commandLine(1))
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Sets the UI culture on the current thread, so ComponentResourceManager loads localized
    ''' texts. Because ApplyResources resets each Text from resources, a later call formats a fresh
    ''' template instead of a string that was already formatted. Errors are logged, not rethrown, so
    ''' the hidden form and menus still work with whatever texts they had.
    ''' </summary>
    Friend Sub ApplyGUILanguage()
        Try
            Threading.Thread.CurrentThread.CurrentUICulture = Settings.Instance.GUICulture

            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))


            resources.ApplyResources(PelbenorContextMenu, "PelbenorContextMenu")
            resources.ApplyResources(SettingsToolStripMenuItem, "SettingsToolStripMenuItem")
            resources.ApplyResources(OpenToolStripMenuItem, "OpenToolStripMenuItem")
            resources.ApplyResources(EnableCaptureMenuItem, "EnableCaptureMenuItem")
            resources.ApplyResources(FeedbackToolStripMenuItem, "FeedbackToolStripMenuItem")
            resources.ApplyResources(UpgradeToolStripMenuItem, "UpgradeToolStripMenuItem")
            resources.ApplyResources(AboutToolStripMenuItem, "AboutToolStripMenuItem")
            resources.ApplyResources(ExitToolStripMenuItem, "ExitToolStripMenuItem")
            resources.ApplyResources(VisitForumMenuItem, "VisitForumMenuItem")
            resources.ApplyResources(InviteFriendMenuItem, "InviteFriendMenuItem")
            ' The tray icon's resources are stored under the key "NotifyIcon1", not under the
            ' field's name.
            resources.ApplyResources(TaskbarNotificationIcon, "NotifyIcon1")

            Dim sHotkey As String = ""

            ' Keys.Menu is the Alt key. Any other hotkey leaves sHotkey empty, so the placeholder
            ' is filled with nothing.
            Select Case Settings.Instance.CaptureHotKey
                Case Keys.Menu
                    sHotkey = Utils.GetResourceManager.GetString("lblHotkeyAlt.Text")
                Case Keys.ControlKey
                    sHotkey = Utils.GetResourceManager.GetString("lblHotkeyControl.Text")
                Case Keys.ShiftKey
                    sHotkey = Utils.GetResourceManager.GetString("lblHotkeyShift.Text")
            End Select

            ' String.Format puts the localized key name into any {0} in the template. A template
            ' with no placeholder is left unchanged.
            EnableCaptureMenuItem.Text = String.Format(EnableCaptureMenuItem.Text, sHotkey)
            TaskbarNotificationIcon.Text = String.Format(TaskbarNotificationIcon.Text, sHotkey)


            ' The form only hosts the tray icon, the context menu and the timers, so it is kept
            ' borderless, invisible and sized 0×0.
            FormBorderStyle = Windows.Forms.FormBorderStyle.None

            Visible = False
            Width = 0
            Height = 0
        Catch ex As Exception
            Utils.LogException(Me.GetType, System.Reflection.MethodBase.GetCurrentMethod, ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The balloon text is built in English here, not loaded from resources. The usage hint is then
    ''' added on a new line, and the balloon is asked to show for 1000 ms.
    ''' </summary>
    Public Sub ToggleLimitedGuiMode()
        _bEnableLimitedGuiMode = Not _bEnableLimitedGuiMode

        If (_bEnableLimitedGuiMode) Then
            TaskbarNotificationIcon.BalloonTipText = "Automatic Translation on."
        Else
            TaskbarNotificationIcon.BalloonTipText = "Automatic Translation mode off."
        End If

        TaskbarNotificationIcon.BalloonTipText = TaskbarNotificationIcon.BalloonTipText + ControlChars.CrLf + "Press Ctrl twice to toggle Automatic Translation mode."
        TaskbarNotificationIcon.ShowBalloonTip(1000)
    End Sub

    ''' <summary>
    ''' The timer is stopped first, so each time it is started it runs exactly one capture, in
    ''' Limited mode, at the last saved mouse rectangle.
    ''' </summary>
    Private Sub RetrievalTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RetrievalTimer.Tick
        Utils.Log("RetrievalTimer Tick - starting retrieval")
        RetrievalTimer.Stop()

        RetrievalManager.Instance.CaptureRetrieveAndDisplay(_lastMouseCoords, PelbenorGuiMode.Limited)

    End Sub

    Private Sub CtrlPressTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CtrlPressTimer.Tick
        _bControlKeyPressedOnce = False
    End Sub

    ''' <summary>
    ''' Button2 (No) is the default, so pressing Enter does not close the program.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        If (MessageBox.Show(Utils.GetResourceManager.GetString("lblClosePelbenorQuestion.Text"), _
                Utils.GetResourceManager.GetString("lblCloseDialogCaption.Text"), _
                         MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes) Then

            EndPelbenor()
        End If
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        RetrievalManager.Instance.ActivatePelbenorWindow()
    End Sub

    ''' <summary>
    ''' If a settings dialog is already open, it is brought to the front instead of opening a second
    ''' one. The dialog is opened through its default form instance.
    ''' </summary>
    Private Sub SettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsToolStripMenuItem.Click
        For Each openForm As Form In Application.OpenForms
            If TypeOf openForm Is dlgSettings Then
                openForm.Activate()
                Exit Sub
            End If
        Next

        dlgSettings.ShowDialog()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim dlgAboutBox As New dlgAbout
        dlgAboutBox.ShowDialog()
    End Sub

    ''' <summary>
    ''' The URL is built by simple concatenation, so BaseWebURL must end with a slash. For example,
    ''' "…/" plus "feedback" gives "…/feedback".
    ''' </summary>
    Private Sub FeedbackToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FeedbackToolStripMenuItem.Click
        Diagnostics.Process.Start(Settings.Instance.BaseWebURL & "feedback")
    End Sub
    ''' <summary>
    ''' The saved setting is flipped and the new value is pushed straight to the monitor, so the
    ''' change takes effect without a restart.
    ''' </summary>
    Private Sub EnableCaptureMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableCaptureMenuItem.Click
        Settings.Instance.EnableHotkeyTextCapture = Not Settings.Instance.EnableHotkeyTextCapture
        HotKeyTextCaptureMonitor.Instance.EnableMonitoring(Settings.Instance.EnableHotkeyTextCapture)
    End Sub
    Private Sub VisitForumMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VisitForumMenuItem.Click
        Diagnostics.Process.Start(Settings.Instance.BaseWebURL & "forum/")
    End Sub
    ''' <summary>
    ''' A manual check uses the same path as the timer. That path stops the timer and sends one
    ''' request for the upgrade URL.
    ''' </summary>
    Private Sub UpgradeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpgradeToolStripMenuItem.Click
        UpgradeCheckTimer_Tick(sender, e)
    End Sub
    Private Sub InviteFriendMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InviteFriendMenuItem.Click
        frmInviteFriends.ShowDialog()
    End Sub

#End Region


#Region "Events Hooking"
    ''' <summary>
    ''' Reads the current selection through the MSHTML DOM of the embedded browser. If no document
    ''' is loaded, it returns early. If there is no text range or the range has no text, the
    ''' clipboard is left as it was. Passing True keeps the text on the clipboard after the program
    ''' exits.
    ''' </summary>
    Friend Sub CopySelectedBrowserTextToClipBoard()
        Utils.Log("in KeyboardHook, CTRL+C Pressed")

        If (RetrievalManager.Instance.frmPelbenor.Browser.Document Is Nothing) Then Exit Sub

        Dim document As IHTMLDocument2 = RetrievalManager.Instance.frmPelbenor.Browser.Document.DomDocument
        Dim sel As IHTMLSelectionObject = document.selection
        Dim txtRange As IHTMLTxtRange = sel.createRange()
        If (txtRange IsNot Nothing) Then
            If (txtRange.text IsNot Nothing) Then
                Clipboard.SetDataObject(txtRange.text, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The tray balloon is shared by several messages. It counts as the upgrade offer only when its
    ''' title equals the localized upgrade title. The installer is started from the temp path that
    ''' _performUpgrade downloaded to.
    ''' </summary>
    Private Sub TaskbarNotificationIcon_BalloonTipClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskbarNotificationIcon.BalloonTipClicked
        If TaskbarNotificationIcon.BalloonTipTitle = Utils.GetResourceManager.GetString("lblUpgradeOfferTitle.Text") Then
            Process.Start(My.Computer.FileSystem.SpecialDirectories.Temp & "\" & UPGRADE_INSTALLER_FILENAME)
            EndPelbenor()

            UpgradeCheckTimer.Stop()
        End If

    End Sub

    ''' <summary>
    ''' Downloads asynchronously into the temp directory under a fixed name, overwriting any earlier
    ''' download. The result is reported through _upgradeDownloadFileCompleted. An invalid URL
    ''' throws from the Uri constructor and is only logged, so no retry is scheduled.
    ''' </summary>
    Private Sub _performUpgrade(ByVal sUpgradeURL As String)
        Try
            Dim webClient As System.Net.WebClient = New System.Net.WebClient()

            Dim remoteUri As Uri
            remoteUri = New Uri(sUpgradeURL)

            AddHandler webClient.DownloadFileCompleted, AddressOf _upgradeDownloadFileCompleted

            webClient.DownloadFileAsync(remoteUri, My.Computer.FileSystem.SpecialDirectories.Temp & "\" & UPGRADE_INSTALLER_FILENAME)
        Catch ex As Exception
            Utils.LogException(Me.GetType, System.Reflection.MethodBase.GetCurrentMethod, ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' On success, the offer balloon is shown with a timeout of 0. On failure or cancellation,
    ''' another check is scheduled for 3,600,000 ms (60 × 60 × 1000).
    ''' </summary>
    Private Sub _upgradeDownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        If Not e.Cancelled And e.Error Is Nothing Then

            TaskbarNotificationIcon.BalloonTipText = Utils.GetResourceManager.GetString("lblUpgradeOffer.Text")
            TaskbarNotificationIcon.BalloonTipIcon = ToolTipIcon.Info
            TaskbarNotificationIcon.BalloonTipTitle = Utils.GetResourceManager.GetString("lblUpgradeOfferTitle.Text")
            TaskbarNotificationIcon.ShowBalloonTip(0)
        Else
            UpgradeCheckTimer.Interval = 3600000  ' check again in one hour
            UpgradeCheckTimer.Start()
        End If
    End Sub


    ''' <summary>
    ''' Dismissing the upgrade offer stops further checks for this session. Other balloons, such as
    ''' the Automatic Translation notice, leave the timer running.
    ''' </summary>
    Private Sub TaskbarNotificationIcon_BalloonTipClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskbarNotificationIcon.BalloonTipClosed
        If TaskbarNotificationIcon.BalloonTipTitle = Utils.GetResourceManager.GetString("lblUpgradeOfferTitle.Text") Then
            UpgradeCheckTimer.Stop()
        End If
    End Sub


    Private Sub TaskbarNotificationIcon_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TaskbarNotificationIcon.MouseClick
    End Sub

    ''' <summary>
    ''' Double-clicking the tray icon does the same as the Open menu item.
    ''' </summary>
    Private Sub TaskbarNotificationIcon_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TaskbarNotificationIcon.MouseDoubleClick
        OpenToolStripMenuItem_Click(sender, e)
    End Sub

#End Region

#Region "Upgrade Handling"
    ''' <summary>
    ''' The timer is stopped before the request, so only one check runs at a time.
    ''' UpgradeCallbackHandler restarts the timer when no upgrade is started.
    ''' </summary>
    Private Sub UpgradeCheckTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpgradeCheckTimer.Tick
        UpgradeCheckTimer.Stop()

        ServerCommunicator.Instance.GetUpgradeURLAsync(AddressOf UpgradeCallbackHandler)
    End Sub

    ''' <summary>
    ''' The whole response body is read as the upgrade URL. Only a URL that starts with the expected
    ''' server address starts a download. Anything else, including an empty body, schedules the next
    ''' check. Every exception is logged and also reschedules a check.
    ''' </summary>
    Private Sub UpgradeCallbackHandler(ByVal asynchronousResult As IAsyncResult)
        ' On the UI thread, so the download's completion shows the balloon and the timer can tick.
        If InvokeRequired Then BeginInvoke(New AsyncCallback(AddressOf UpgradeCallbackHandler), asynchronousResult) : Exit Sub
        Try
            ' State of request is asynchronous.
            Dim myRequestState As RequestState = CType(asynchronousResult.AsyncState, RequestState)
            Dim myHttpWebRequest As HttpWebRequest = myRequestState.request

            ' EndGetResponse throws when the request fails, including on an HTTP error status, so
            ' those cases go to the retry in the Catch block.
            myRequestState.response = CType(myHttpWebRequest.EndGetResponse(asynchronousResult), HttpWebResponse)

            ' Read the response into a Stream object.
            ' Read the content into a string
            Dim responseStream As IO.Stream = myRequestState.response.GetResponseStream()
            Dim myStreamReader As TextReader = New StreamReader(responseStream)
            Dim sUpgradeURL As String = myStreamReader.ReadToEnd()
            ' Closing the response also releases the stream it provided, so the reader is not
            ' closed separately.
            myRequestState.response.Close()


            If (sUpgradeURL.StartsWith("http://www.zenvera.example")) Then
                _performUpgrade(sUpgradeURL)
            Else
                UpgradeCheckTimer.Interval = 3600000  ' check again in one hour
                UpgradeCheckTimer.Start()
            End If

        Catch ex As Exception
            Utils.LogException(Me.GetType, System.Reflection.MethodBase.GetCurrentMethod, ex, True)
            ' try again in one hour
            UpgradeCheckTimer.Interval = 3600000  ' check again in one hour
            UpgradeCheckTimer.Start()
        End Try

    End Sub
#End Region


End Class
