Imports System.ComponentModel
Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms

Public Class HotkeyCaptureTests
    ''' <summary>
    ''' These flags let the tests read and replace private instance fields of HookForm by
    ''' reflection.
    ''' </summary>
    Private Const NP As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    <Fact>
    Public Sub CaptureReadsTheWordUnderThePointAndNamesAWindowWithoutText()
        FreshRegistry()
        Using f As New Form With {.Text = "Notes", .StartPosition = FormStartPosition.Manual, .Location = New Point(40, 40), .ClientSize = New Size(300, 120)}
            Dim tb As New TextBox With {.Text = "green apple", .Location = New Point(5, 5), .Width = 200}
            Dim lbl As New Label With {.Text = "Sunny day", .Location = New Point(5, 40), .AutoSize = True}
            Dim pic As New PictureBox With {.Location = New Point(5, 70), .Size = New Size(50, 40)}
            f.Controls.AddRange({tb, lbl, pic})
            f.Show()
            Application.DoEvents()
            Dim reports As New List(Of String)
            Dim w As New BackgroundWorker With {.WorkerReportsProgress = True}
            AddHandler w.ProgressChanged, Sub(s, e) reports.Add(CType(e.ProgressPercentage, ReportProgressStage).ToString() & ":" & CStr(e.UserState))
            Dim capture = Function(c As Control, p As Point, m As PelbenorGuiMode) TextCapturer.Instance.CaptureTextAtCursor(New Rectangle(c.PointToScreen(p), Size.Empty), Rectangle.Empty, w, m)
            ' Index 8 of "green apple" is the second p and index 5 is the space, so one point
            ' lands inside apple and the other between the words.
            Dim onApple As Point = tb.GetPositionFromCharIndex(8), onSpace As Point = tb.GetPositionFromCharIndex(5)
            Assert.Equal("apple", capture(tb, onApple + New Size(2, 4), PelbenorGuiMode.Full))
            Assert.Equal("", capture(tb, onSpace + New Size(1, 4), PelbenorGuiMode.Full))
            Assert.Equal("Sunny day", capture(lbl, New Point(3, 3), PelbenorGuiMode.Full))
            Assert.Equal("", capture(pic, New Point(10, 10), PelbenorGuiMode.Limited))
            Assert.Equal("", capture(pic, New Point(10, 10), PelbenorGuiMode.Full))
            ' Five captures give four reports, so only one of the two picture-box captures
            ' reports. It names the form by its title, since the box holds no text.
            Assert.Equal({"WORD_CAPTURED:apple", "WORD_CAPTURED:", "WORD_CAPTURED:Sunny day", "UNSUPPORTED_CONTENT_TYPE:Notes"}, reports)
        End Using
    End Sub

    <Fact>
    Public Sub HotkeyRightClickIsSwallowedAndMonitorEventsStartFullLookupsOnlyWhileCaptureIsOn()
        Dim rec As New Recorder, h As HookForm = NewMonitor(rec, Keys.ControlKey)
        Try
            ' &H204 and &H205 are WM_RBUTTONDOWN and WM_RBUTTONUP, and &H100 and &H101 are
            ' WM_KEYDOWN and WM_KEYUP. Without the hotkey held, the right click passes through.
            Assert.False(Send(&H204))
            Send(&H205)
            Send(&H100, Keys.ControlKey)
            Assert.True(Send(&H204))
            Assert.True(Send(&H205))
            Send(&H101, Keys.ControlKey)
            Assert.False(Send(&H204))
            Assert.Equal("Full", String.Join(",", rec.Retrievals))
            Dim monitor As WMonitorXLib.WMonitorXClass = GetType(HookForm).GetField("_wMonitor", NP).GetValue(h)
            ' A monitor notification while capture is on starts a second Full lookup once messages
            ' are pumped.
            monitor.Notify(0, 5, 6, 50, 60)
            Pump(50)
            Assert.Equal("Full,Full", String.Join(",", rec.Retrievals))
            ' With monitoring off, neither the hotkey click nor a notification starts a lookup, so
            ' the count stays at two.
            h.EnableMonitoring(False)
            Send(&H100, Keys.ControlKey)
            Assert.False(Send(&H204))
            monitor.Notify(0, 5, 6, 50, 60)
            Pump(50)
            Assert.Equal(2, rec.Retrievals.Count)
        Finally
            h.StopMonitoring()
        End Try
    End Sub

    <Fact>
    Public Sub CtrlTwiceTogglesLimitedModeWhoseRestingMouseStartsALimitedLookup()
        Dim rec As New Recorder, h As HookForm = NewMonitor(rec, Keys.ShiftKey)
        Try
            ' Shift is the hotkey here, so Ctrl taps only count toward the limited-mode toggle.
            ' Two taps 300 ms apart do not toggle.
            Tap(Keys.ControlKey)
            Pump(300)
            Tap(Keys.ControlKey)
            Assert.Equal(0, rec.Toggles)
            Pump(300)
            ' The earlier tap is 300 ms back, so only these two back-to-back taps pair and toggle
            ' once.
            Tap(Keys.ControlKey)
            Tap(Keys.ControlKey)
            Assert.Equal(1, rec.Toggles)
            Cursor.Position = New Point(7, 7)
            ' &H200 is WM_MOUSEMOVE. The mouse then rests at (7,7) for 2.3 s, long enough for the
            ' resting lookup to start in Limited mode.
            Send(&H200)
            Pump(2300)
            Assert.Equal("Limited", String.Join(",", rec.Retrievals))
        Finally
            h.StopMonitoring()
        End Try
    End Sub

    Public Class Recorder
        ''' <summary>
        ''' Start and Toggle must match the signatures of the delegate fields they replace, or
        ''' CreateDelegate throws.
        ''' </summary>
        Public Retrievals As New List(Of PelbenorGuiMode), Toggles As Integer
        Public Sub Start(ByVal e As WindowsHookLib.MouseEventArgs, ByVal mode As PelbenorGuiMode)
            Retrievals.Add(mode)
        End Sub
        Public Sub Toggle()
            Toggles += 1
        End Sub
    End Class

    ' A started monitor whose lookups and mode toggles are recorded instead of run.
    Private Function NewMonitor(ByVal rec As Recorder, ByVal hotkey As Keys) As HookForm
        FreshRegistry()
        Settings.Instance.CaptureHotKey = hotkey
        Dim h As New HookForm
        ' Reading Handle creates the window handle of HookForm's main form before monitoring
        ' starts. The value itself is not used.
        Dim unused As IntPtr = CType(GetType(HookForm).GetField("_frmMain", NP).GetValue(h), Form).Handle
        Dim redirect = Sub(field As String, method As String)
                           Dim fld As FieldInfo = GetType(HookForm).GetField(field, NP)
                           ' Binds the recorder's method to the field's own delegate type, so
                           ' HookForm calls the recorder in place of what the field held.
                           fld.SetValue(h, [Delegate].CreateDelegate(fld.FieldType, rec, method))
                       End Sub
        redirect("_startRetrievalDelegate", "Start")
        redirect("_toggleLimitedGuiModeDelegate", "Toggle")
        h.EnableMonitoring(True)
        Return h
    End Function

    ' Hands a window message to the installed message filters, as Mono's message loop does.
    Private Function Send(ByVal msg As Integer, Optional ByVal key As Keys = Keys.None) As Boolean
        ' The key travels in wParam, and the window handle is zero because no window receives the
        ' message.
        Dim m As Message = Message.Create(IntPtr.Zero, msg, New IntPtr(CInt(key)), IntPtr.Zero)
        Dim swallowed As Boolean = Application.FilterMessage(m)
        Application.DoEvents()
        Return swallowed
    End Function

    Private Sub Tap(ByVal key As Keys)
        Send(&H100, key)
        Send(&H101, key)
    End Sub

    Private Sub Pump(ByVal ms As Integer)
        Dim until As Date = Date.Now.AddMilliseconds(ms)
        While Date.Now < until
            ' Timers and posted callbacks run only while this loop pumps messages, which it does
            ' every 10 ms.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub
End Class
