'WARNING: AOT code below ahead!
Partial Public Class HookForm

#Region "AOT Code"

#Region "Form Security & Style"

#Region "Form CreateParams Override to hide from Alt-Tab"
    Const GWL_EXSTYLE As Integer = (-20)
    Const WS_EX_TOOLWINDOW As Integer = &H80
    Const WS_EX_APPWINDOW As Integer = &H40000
    Const WS_POPUP As Integer = &H80000000
    Const WS_EX_TOPMOST As Integer = &H8

    ' ToolWindows do not show in the Alt-Tab list
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams()
            ' Assignment, not Or, replaces every base style, so the window is a bare popup; the
            ' ex-style omits WS_EX_APPWINDOW and becomes a topmost tool window kept out of
            ' Alt-Tab.
            cp.Style = WS_POPUP
            cp.ExStyle = WS_EX_TOOLWINDOW Or WS_EX_TOPMOST
            Return cp
        End Get
    End Property
#End Region

    Private Sub HookForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Hooks are removed before Kill, because nothing after Kill runs.
            _removeHooks()
            Process.GetCurrentProcess.Kill()
        Catch ex As Exception
            Utils.LogException(Me.GetType, System.Reflection.MethodBase.GetCurrentMethod, ex)

        End Try
    End Sub

    Private Sub HookForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Width = 0
        Me.Height = 0
    End Sub
#End Region

#Region "Variables, delegates, and properties"
    Private _bHotkeyState As Boolean
    Private _bControlKeyPressedOnce As Boolean
    Private _bMouseIdle As Boolean = True
    Private _bCancelMouseUp As Boolean
    Private _bEnableLimitedGuiMode As Boolean

    Private _mouseDownDelegate As MouseEventDelegate
    Private _mouseUpDelegate As MouseEventDelegate
    Private _keyboardKeyDownDelegate As KeyboardEventDelegate
    Private _keyboardKeyUpDelegate As KeyboardEventDelegate
    Private _clipboardCopyDelegate As SimpleDelegate
    Private _startRetrievalDelegate As StartRetrievalDelegate
    Private _endPelbenorDelegate As SimpleDelegate
    Private _toggleLimitedGuiModeDelegate As SimpleDelegate
    Private _bHooksInstalled As Boolean
    Private _frmMain As MainForm
    Private _lastMouseEvt As WindowsHookLib.MouseEventArgs
    Private _wMonitor As WMonitorXLib.WMonitorXClass

#End Region

#Region "Sub new() and Sub init"

    Public Sub New()
        InitializeComponent()
        _frmMain = MainForm
        _startRetrievalDelegate = Sub(e As WindowsHookLib.MouseEventArgs, GUIMode As PelbenorGuiMode) RetrievalManager.Instance.CaptureRetrieveAndDisplay(New Rectangle(e.Location, Size.Empty), GUIMode)
        _toggleLimitedGuiModeDelegate = AddressOf _frmMain.ToggleLimitedGuiMode
        _clipboardCopyDelegate = AddressOf _frmMain.CopySelectedBrowserTextToClipBoard
        _endPelbenorDelegate = AddressOf _frmMain.EndPelbenor
        AddHandler Microsoft.Win32.SystemEvents.PowerModeChanged, AddressOf SystemEvents_PowerModeChanged
    End Sub

    Public Sub ActivateHooks(ByVal bActivate As Boolean)
        If bActivate Then
            ' The flag check keeps hooks from being installed or removed twice.
            If _bHooksInstalled = False Then _installHooks()
        Else
            If _bHooksInstalled Then _removeHooks()
        End If
    End Sub

    Private Sub _installHooks()
        MouseHook1.InstallHook()
        KeyboardHook1.InstallHook()
        ' Set only after both installs return; if one throws, the flag stays False.
        _bHooksInstalled = True
    End Sub

    Private Sub _removeHooks()
        MouseHook1.RemoveHook()
        KeyboardHook1.RemoveHook()
        _bHooksInstalled = False
    End Sub

#End Region

#Region "Mouse Hook Logic"
    Private Sub MouseHook1_MouseDown(ByVal sender As Object, ByVal e As WindowsHookLib.MouseEventArgs) Handles MouseHook1.MouseDown
        'check if mouse is idle to prevent multiple double-clicks from calling 
        'hooks multiple times
        If _bHotkeyState And e.Button = Windows.Forms.MouseButtons.Right And _bMouseIdle Then
            Utils.Log("In Mouse Hook - HOTKEY+CLICK captured")

            'cancels the click itself or any other app using the mouse will interpret 
            'this as a 2 pixel move. This creates the problem where you HotkeyState 
            'is True but the mouse keeps twitching 2 pixels when the user may be moving
            'the mouse to pick up the pen (for example) or this move code clashes with
            'what the app is doing itself - user tinkerings with opacity slider after 
            'Ctrl-click on Opacity label is one example.

            'this then causes 'dasky outline' and instant-function problems with
            'Pelbenor that we don't want. So cancel this!

            e.Handled = True
            ' Swallows the matching MouseUp too, so the target app sees neither half of the click.
            _bCancelMouseUp = True

            _call2ParamDelegate(_startRetrievalDelegate, e, PelbenorGuiMode.Full)

            'since the MouseDown already called, don't allow this MouseDown to call 
            'hooks again
            _bMouseIdle = False
        End If
    End Sub

    Private Sub MouseHook1_MouseUp(ByVal sender As Object, ByVal e As WindowsHookLib.MouseEventArgs) Handles MouseHook1.MouseUp
        If _bCancelMouseUp Then
            ' Cleared here so only the one MouseUp after a captured click is swallowed.
            _bCancelMouseUp = False
            e.Handled = True
        End If
    End Sub

#End Region

#Region "Keyboard Hook Logic"
    Private Sub KeyboardHook1_KeyDown(ByVal sender As Object, ByVal e As WindowsHookLib.KeyBoardEventArgs) Handles KeyboardHook1.KeyDown
        If e.KeyValue = Settings.Instance.CaptureHotKey Then
            _bHotkeyState = True
        End If

        'toggles Limited mode when Control is pressed twice

        If e.KeyValue = Keys.ControlKey And _bControlKeyPressedOnce Then
            _bEnableLimitedGuiMode = Not _bEnableLimitedGuiMode
            _frmMain.BeginInvoke(_toggleLimitedGuiModeDelegate)
        End If

    End Sub
    Private Sub KeyboardHook1_KeyUp(ByVal sender As Object, ByVal e As WindowsHookLib.KeyBoardEventArgs) Handles KeyboardHook1.KeyUp
        If e.KeyValue = Settings.Instance.CaptureHotKey Then
            _bHotkeyState = False
            ' CtrlPressTimer (200 ms) is started here, on the hotkey's KeyUp, and on Control's below.
            CtrlPressTimer.Start()
            _bMouseIdle = True
        End If

        If e.KeyValue = Keys.ControlKey Then
            _bControlKeyPressedOnce = True
            CtrlPressTimer.Start()
        End If
    End Sub

#End Region

#Region "Hook Delegate Helper Subs"
    Private Sub _callHookDelegate(ByVal _delegate As [Delegate], ByVal sender As Object, ByVal e As Object)
        ' Order must match the delegate's (sender, e) parameters, since BeginInvoke passes the
        ' array positionally.
        Dim params(1) As Object
        params(0) = sender
        params(1) = e

    'Invoke actually blocks the use of this program. Begininvoke does not.
    Me._frmMain.BeginInvoke(_delegate, params)
    End Sub

    Private Sub _call2ParamDelegate(ByVal _delegate As [Delegate], ByVal p1 As Object, ByVal p2 As Object)
        ' Order must match StartRetrievalDelegate: mouse args first, then the GUI mode.
        Dim params(1) As Object
        params(0) = p1
        params(1) = p2
        Me._frmMain.BeginInvoke(_delegate, params)
    End Sub
#End Region


#Region "Power Change Events and Timer to re-enable hook"
    Private Sub SystemEvents_PowerModeChanged(ByVal sender As Object, ByVal e As Microsoft.Win32.PowerModeChangedEventArgs)
        Select Case e.Mode
            Case Microsoft.Win32.PowerModes.Suspend
                Utils.Log("PowerModeChanged: Suspend event caught")
            Case Microsoft.Win32.PowerModes.Resume
                Utils.Log("PowerModeChanged: Resume event caught. Hooks installed: " & _bHooksInstalled)
                    ' Hooks are dropped on resume and reinstalled later by tmrDelayHooks, 5000 ms
                    ' after, and only if hotkey capture is enabled.
                    If _bHooksInstalled Then _removeHooks()
                    If Settings.Instance.EnableHotkeyTextCapture Then
                        tmrDelayHooks.Start()
                    End If
        End Select
    End Sub

    Private Sub tmrDelayHooks_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrDelayHooks.Tick
        Utils.Log("Enabling hooks after resume")
        ' Stopped first so the reinstall runs once per resume.
        tmrDelayHooks.Stop()
        ActivateHooks(True)
    End Sub
#End Region

#Region "Mouse Move and Control Key timer"
    Private Sub MouseHook1_MouseMove(ByVal sender As Object, ByVal e As WindowsHookLib.MouseEventArgs) Handles MouseHook1.MouseMove
        ' Kept for RetrievalTimer_Tick, which has no event args of its own.
        _lastMouseEvt = e

        If _bEnableLimitedGuiMode Then
            ' Stop then Start restarts the 2000 ms countdown on every move, so retrieval fires
            ' only after the mouse has stayed still for 2 s.
            RetrievalTimer.Stop()
            RetrievalTimer.Start()
        End If
    End Sub

    Private Sub CtrlPressTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtrlPressTimer.Tick
        CtrlPressTimer.Stop()
        _bControlKeyPressedOnce = False
    End Sub

    'Starts retrieval of text after Mouse has stopped moving.
    Private Sub RetrievalTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RetrievalTimer.Tick
        Utils.Log("RetrievalTimer Tick - starting retrieval")
        ' One retrieval per pause; the next move restarts the timer. _lastMouseEvt is set, because
        ' only MouseMove starts this timer.
        RetrievalTimer.Stop()
        _call2ParamDelegate(_startRetrievalDelegate, _lastMouseEvt, PelbenorGuiMode.Limited)

    End Sub

    Private Sub StartMonitoring()
        _wMonitor = New WMonitorXLib.WMonitorXClass
        AddHandler _wMonitor.WEvent, AddressOf _wMonitor_WEvent
        _wMonitor.Start()
        ActivateHooks(True)
    End Sub

    Public Sub RestartMonitoring()
        ' Stops the monitor before StartMonitoring so it is restarted, not started twice.
        _wMonitor?.Stop()
        StartMonitoring()
    End Sub

    Public Sub StopMonitoring()
        _wMonitor?.Stop()
        ActivateHooks(False)
    End Sub

    Public Sub EnableMonitoring(ByVal bEnable As Boolean)
        If bEnable Then
            RestartMonitoring()
        Else
            StopMonitoring()
        End If
    End Sub

    Private Sub _wMonitor_WEvent(ByVal hwnd As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        'dummy event from the WMonitor library. the old mono or EqMonitor library were j(::) with OS security and killed single finger gesture and intercept hooks in Windows Vista

        'we basically hijack the WMonitor events.
        'XP and below - the event is strobed from a quasi-input sniff. This is done to capture screen drags of window resizing etc.
        'VISTA and above - this event only fires when the drag events are finished. so when resizing is stopped, capture retrieves the text itself.
        'this was to later avoid another event handler and circumvent the race condition where WMonitor would change screenhandle to img output window on creation

        'We can use this difference to go into pure non-caret/keyboard capture mode i.e. only mouse/gesture events used for retrieval
        'example: keyboard capture in a terminal app window or anything that interferes - personal security monitoring app .

        'WIN7 - only WMonitor event fires, so once we get to a Windows version higher than XP natively, just run the WMonitor capture event and leave all earlier mechanisms

        _call2ParamDelegate(_startRetrievalDelegate, New WindowsHookLib.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, x1, y1, 0), PelbenorGuiMode.Full)

    End Sub

#End Region

#End Region

End Class

Friend Delegate Sub ActivateHooksDelegate(ByVal bActivate As Boolean)
Friend Delegate Sub KeyboardEventDelegate(ByVal sender As Object, ByVal e As WindowsHookLib.KeyBoardEventArgs)
Friend Delegate Sub MouseEventDelegate(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
Friend Delegate Sub SimpleDelegate()
''' <summary>
''' Parameter order is relied on by _call2ParamDelegate's array.
''' </summary>
Friend Delegate Sub StartRetrievalDelegate(ByVal e As WindowsHookLib.MouseEventArgs, ByVal GUIMode As PelbenorGuiMode)
