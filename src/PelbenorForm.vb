' Shows a borderless lookup window with an embedded browser that displays retrieval results for a
' typed term under four category tabs. A search from Enter or the search button clears the per-tab
' HTML cache and asks the shared RetrievalManager to retrieve and display. Tab clicks, F5 and the
' tab arrow buttons reuse the current term without clearing the cache. Every child position is
' computed in PelbenorForm_Resize, which load, language changes, grip drags, maximize or restore
' and GUIMode switches all call. GUIMode switches between the full window and a small limited
' popup. Dragging, sizing, the rounded outline and hiding instead of closing are handled in code
' here.
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Public NotInheritable Class PelbenorForm

#Region "User API Declarations"
    ''' <summary>
    ''' Feature and flag values passed to urlmon; the flags are single bits that can be combined
    ''' with Or, and the constructor uses the navigation-sounds feature with the process-wide flag.
    ''' </summary>
    Private Const FEATURE_DISABLE_NAVIGATION_SOUNDS = 21
    Private Const SET_FEATURE_ON_THREAD = &H1
    Private Const SET_FEATURE_ON_PROCESS = &H2
    Private Const SET_FEATURE_IN_REGISTRY = &H4
    Private Const SET_FEATURE_ON_THREAD_LOCALMACHINE = &H8
    Private Const SET_FEATURE_ON_THREAD_INTRANET = &H10
    Private Const SET_FEATURE_ON_THREAD_TRUSTED = &H20
    Private Const SET_FEATURE_ON_THREAD_INTERNET = &H40
    Private Const SET_FEATURE_ON_THREAD_RESTRICTED = &H80
    Public Declare Function AnimateWindow Lib "user32" (ByVal hwnd As Long, _
                  ByVal dwTime As Long, _
                  ByVal dwFlags As Long) As Boolean

    Public Declare Function CoInternetSetFeatureEnabled Lib "urlmon.dll" (ByVal FeatureEntry As Integer, ByVal dwFlags As Long, ByVal fEnable As Long) As Long

    <DllImport("urlmon.dll", ExactSpelling:=True), _
     System.Security.SecurityCritical(), _
     System.Security.SuppressUnmanagedCodeSecurity()> _
    Public Shared Function CoInternetSetFeatureEnabled(ByVal featureEntry As Integer, _
     ByVal dwFlags As Integer, _
     ByVal fEnable As Boolean) As Integer
    End Function

#End Region

#Region "Members"

	''' <summary>
	''' Offset of the cursor from the form's top-left corner at mouse-down, in screen pixels, so a
	''' drag keeps the grabbed point under the cursor.
	''' </summary>
	Private _mouseX As Integer
    Private _mouseY As Integer
	''' <summary>
	''' Reused on each drag step to build the new form location.
	''' </summary>
	Private newPoint As Drawing.Point = New Drawing.Point

	''' <summary>
	''' Height from the designer, captured in the constructor before any screen-relative sizing
	''' changes it.
	''' </summary>
	Private _originalHeight As Integer
	''' <summary>
	''' Set while the left button is held on the size grip, so mouse moves resize instead of move.
	''' </summary>
	Private _bResizeFlag As Boolean
	''' <summary>
	''' Guards against re-entry while a resize step runs, because Application.DoEvents inside that
	''' step can dispatch another MouseMove.
	''' </summary>
	Private _bRedrawInProcess As Boolean

	Private _resizeMouseDownLocation As Drawing.Point
	''' <summary>
	''' Width and height (as X and Y) of the last full-mode layout, restored when GUIMode goes back
	''' to Full.
	''' </summary>
	Private _lastFormSize As Drawing.Point

	Private _currentGUIMode As PelbenorGuiMode
	''' <summary>
	''' Screen location used when the limited mode is configured; it must be set before GUIMode is
	''' set to Limited, because the setter reads it at once.
	''' </summary>
	Private _startingPosition As Drawing.Point

	''' <summary>
	''' Tab that was active before the latest tab click, so its page can be cached before the new
	''' tab loads.
	''' </summary>
	Private _lastSelectedTabLabel As Label
	Private _activeTabLabel As Label
	Private _frmMain As MainForm

#End Region

	''' <summary>
	''' Tab tags 1 to 4 are cast directly to the content-type enum, so the tags and enum values must
	''' stay aligned.
	''' </summary>
	Friend ReadOnly Property ActiveSearchType() As EnumRetrieverContentTypes
		Get
			Return CType(_activeTabLabel.Tag, EnumRetrieverContentTypes)
		End Get
	End Property

	Public ReadOnly Property OriginalHeight() As Integer
		Get
			Return _originalHeight
		End Get
	End Property

#Region "Form Code"

#Region "Init"

	Public Sub New()
        MyBase.New()
        ' Call the InitializeComponent() procedure.
        InitializeComponent()
		' Captured right after InitializeComponent, so it reflects the designer height and not the
		' later screen-based size.
		_originalHeight = Me.Height
		' Makes the whole form repaint on every resize, because the drawn outline and tab graphics
		' depend on the full size.
		Me.ResizeRedraw = True
		' The cache and the tab dictionaries must exist before any event handler that uses them
		' can run.
		_initResultsCache()
        ' Add any initialization after the InitializeComponent() call.
        _initializeTabControls()

		' Turns off navigation click sounds for the whole process; a failure is only logged, so
		' the form still opens.
		Try
			CoInternetSetFeatureEnabled(FEATURE_DISABLE_NAVIGATION_SOUNDS, SET_FEATURE_ON_PROCESS, True)
		Catch ex As Exception
			LogException([GetType](), System.Reflection.MethodBase.GetCurrentMethod, ex, True)
		End Try

	End Sub

#End Region

#Region "Form events"
	Private Sub PelbenorForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		' The main form may not be found yet on the first activation, so both levels are
		' null-checked before the Open item is disabled.
		If _frmMain IsNot Nothing Then
			If _frmMain.OpenToolStripMenuItem IsNot Nothing Then
				_frmMain.OpenToolStripMenuItem.Enabled = False
			End If
		End If

		' Next(100) returns 0 to 99, so values 81 to 99 (19 of 100) show the hotkey tip on about
		' one activation in five.
		Dim objRandom As New Random()
		Dim randomNumber As Integer = objRandom.Next(100)

		If randomNumber > 80 Then
			lblExplanation.Visible = True
		Else
			lblExplanation.Visible = False
		End If

	End Sub

    Private Sub _performResizeOfHtmlContents()
        ' args(1) gives a two-element array of Nothing; the page's resizeObjects function receives
        ' it as its arguments.
        Dim args(1) As Object
        Browser.Document.InvokeScript("resizeObjects", args)
    End Sub

	Private Sub PelbenorForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
		' Re-enables the item disabled in PelbenorForm_Activated; this relies on _frmMain having
		' been set in Load.
		_frmMain.OpenToolStripMenuItem.Enabled = True
	End Sub

	' Mono raises no Deactivate when the active form hides.
	Private Sub PelbenorForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
		If Not Visible AndAlso _frmMain IsNot Nothing Then PelbenorForm_Deactivate(sender, e)
	End Sub

	' Under X11 a maximize or restore arrives after Maximize_Restore has laid the controls out.
	Private Sub PelbenorForm_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
		' The _collTabLabels check skips size changes raised during InitializeComponent, before
		' the tab dictionaries exist.
		If _currentGUIMode = PelbenorGuiMode.Full AndAlso _collTabLabels IsNot Nothing Then PelbenorForm_Resize(sender, e)
	End Sub

    ''' <summary>
    ''' A close by the user is cancelled so the form, its browser and its cache survive and can be
    ''' shown again. Any other close, such as the application's exit or a shutdown, goes ahead.
    ''' </summary>
    Private Sub PelbenorForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason <> CloseReason.UserClosing Then Exit Sub
        Me.Hide()
        e.Cancel = True
        ' Opacity 0 keeps the hidden form invisible until _configureFormGUI sets it to 1 (Full) or
        ' 0.9 (Limited).
        Me.Opacity = 0
    End Sub

    Private Sub PelbenorForm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Character 27 is Escape; it takes the same path as the close button, whose handler
        ' ignores its arguments.
        If Asc(e.KeyChar) = 27 Then 'ESC
            e.Handled = True
            pbCloseButton_Click(Nothing, Nothing)
        End If
    End Sub

	Private Sub PelbenorForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
		' Order matters: texts first, then the main form lookup, then the language pass (which
		' re-applies resources and lays out), then the screen-relative size and a final layout for
		' that size.
		_setLocalizedTexts()
		_frmMain = _getMainForm()
		ApplyGUILanguage()
		_setSizeRelativeToScreen()
		' Call resize to adjust all the child components
		PelbenorForm_Resize(sender, e)
	End Sub

	Private Sub _setSizeRelativeToScreen()
		' The width scales with the primary working area, 360 pixels per 1024; for example, 1920
		' gives 675 wide and 675 * 3 / 4 = 506.25, stored as 506 high.
		Me.Width = Screen.PrimaryScreen.WorkingArea.Size.Width / 1024 * 360
		Me.Height = Me.Width * 3 / 4
	End Sub

	''' <summary>
	''' Returns the first open MainForm, or Nothing when none is open.
	''' </summary>
	Private Function _getMainForm() As MainForm
		Dim currentForm As Control
		Dim frmMain As MainForm = Nothing
		For Each currentForm In Application.OpenForms
			If TypeOf currentForm Is MainForm Then
				frmMain = currentForm
				Exit For
			End If
		Next
		Return frmMain
	End Function

	Friend Sub ApplyGUILanguage()
		' The thread culture is set first, so both the resource manager below and
		' GetResourceManager resolve strings for the chosen language.
		Threading.Thread.CurrentThread.CurrentUICulture = Pelbenor.Settings.Instance.GUICulture

		Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(PelbenorForm))
		' Re-applying the form's designer resources can overwrite texts and sizes, so the custom
		' texts and the layout are redone afterwards.
		resources.ApplyResources(Me, Me.Name, System.Threading.Thread.CurrentThread.CurrentUICulture)
		_setLocalizedTexts()
		PelbenorForm_Resize(Nothing, Nothing)
	End Sub

	Private Sub _setLocalizedTexts()
		' Tab captions come from the shared resource strings and are upper-cased for display.
		lblTabWords.Text = GetResourceManager.GetString("lblWords.Text").ToUpper
		lblTabVideo.Text = GetResourceManager.GetString("lblVideo.Text").ToUpper
		lblTabPictures.Text = GetResourceManager.GetString("lblImages.Text").ToUpper
		lblTabSounds.Text = GetResourceManager.GetString("lblSounds.Text").ToUpper

		Dim mainFormResources As New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
		' Takes the explanation label's designer properties from MainForm's resources; its Text is
		' then replaced below.
		mainFormResources.ApplyResources(lblExplanation, "lblExplanation")
		Dim hotkeyName As String = ""
		' Only Alt, Control and Shift have names; any other capture key leaves hotkeyName empty.
		Select Case Settings.Instance.CaptureHotKey
			Case Keys.Menu
				hotkeyName = GetResourceManager.GetString("lblHotkeyAlt.Text")
			Case Keys.ControlKey
				hotkeyName = GetResourceManager.GetString("lblHotkeyControl.Text")
			Case Keys.ShiftKey
				hotkeyName = GetResourceManager.GetString("lblHotkeyShift.Text")
		End Select
		lblExplanation.Text = GetResourceManager.GetString("lblExplanationTip.Text")
		' The tip string is used as a format string, and its first placeholder receives the hotkey
		' name.
		lblExplanation.Text = String.Format(lblExplanation.Text, hotkeyName)

	End Sub

	''' <summary>
	''' Builds the window outline from 16-pixel arcs and straight edges and installs it as the
	''' form's Region; it is called only in Full mode, while Limited mode resets the Region to
	''' Nothing.
	''' </summary>
	Private Sub _drawRoundedRegion()
		Dim gp As New System.Drawing.Drawing2D.GraphicsPath
		Dim X As Integer = 0
		Dim offset As Integer
		Dim d As Integer
		gp.StartFigure()
		d = 16
		offset = d / 2
		gp.AddArc(New Rectangle(X, X, d, d), 180, 90)
		gp.AddLine(d, X + 1, Me.Width - d, X + 1)
		gp.AddArc(New Rectangle(Me.Width - d - X, X, d, d), -90, 90)
		gp.AddLine(Me.Width - X, d, Me.Width - X, Me.Height - X)
		gp.AddLine(Me.Width - offset - X, Me.Height - X, offset + X, Me.Height - X)
		gp.AddArc(New Rectangle(X, Me.Height - d - X, d, d), 90, 90)
		gp.CloseFigure()
		' The old region is disposed only after the new one is assigned, so the form always has a
		' region.
		Dim oldRegion As System.Drawing.Region = Me.Region
		Me.Region = New System.Drawing.Region(gp)
		gp.Dispose()
		If oldRegion IsNot Nothing Then oldRegion.Dispose()
	End Sub

#Region "Form Mouse Movement"

	Private Sub PelbenorForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
		' MousePosition is in screen coordinates, so the offset is right whichever child control
		' forwarded the event.
		_mouseX = MousePosition.X - Me.Location.X
		_mouseY = MousePosition.Y - Me.Location.Y
	End Sub

	Private Sub PelbenorForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
		If e.Button = Windows.Forms.MouseButtons.Left Then
			If _bResizeFlag Then
				' Resize
				If _bRedrawInProcess = False Then
					' Get new width/height and set form to the new width/height
					_bRedrawInProcess = True
					' The event point is relative to the grip; converting it to screen coordinates
					' and subtracting the form's top-left gives the new size. For example, with
					' the form at (100,100) and the cursor at screen (600,480), the size becomes
					' 500 by 380.
					Dim p As Point = pbSizeGrip.PointToScreen(New System.Drawing.Point(e.X, e.Y))

					Me.Height = p.Y - Me.Top
					Me.Width = p.X - Me.Left
					' Lets the size change paint before the child layout runs; the in-process flag
					' blocks the nested move events this can dispatch.
					Application.DoEvents()
					' Call resize to adjust all the child components
					PelbenorForm_Resize(Nothing, Nothing)
					_bRedrawInProcess = False
				End If
			Else
				' For example, if the form is at (100,100) and was grabbed at screen (130,110),
				' the offset is (30,10); with the cursor at (200,300), the form moves to
				' (170,290).
				newPoint = MousePosition
				newPoint.X = newPoint.X - _mouseX
				newPoint.Y = newPoint.Y - _mouseY
				Me.Location = newPoint
			End If
		End If
	End Sub

#End Region

#End Region

#Region "Form Controls"

#Region "TextBox (tbSearchTerm)"

	Private Sub tbTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbTerm.KeyDown
		If e.KeyCode = Keys.Enter Then
			e.Handled = True
			' Suppressing the key press stops the text box from also handling Enter.
			e.SuppressKeyPress = True
			_startNewRetrieval(tbTerm.Text, True)
		End If
	End Sub

	''' <summary>
	''' bClearCache is True only for a fresh search; refreshes and tab switches keep the cached tab
	''' pages.
	''' </summary>
	Private Sub _startNewRetrieval(ByVal term As String, ByVal bClearCache As Boolean)
		If bClearCache Then
			ClearCachedResults()
		End If
		RetrievalManager.Instance.RetrieveAndDisplay(term)
	End Sub

#End Region

	''' <summary>Procedure for Screen/Form resizing and control repositioning</summary>
	Friend Sub PelbenorForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs)

		Log("Enter PelbenorForm::Resize")

		' Any layout exception is logged instead of raised, because this runs from event handlers
		' and during load; the exit log runs in every case.
		Try

			Dim dpiScale As Double = GetDPICoefficient()

			pbLogoBackground.Width = Me.Width - 2
			pbLogoBackground.Left = 1

			' The top buttons sit at fixed offsets from the right edge; the restore button shares
			' the maximize slot because only one of them is visible at a time.
			pbMenuButton.Left = Me.Width - 85
			pbMenuButton.Top = 15
			pbMinimizeButton.Left = Me.Width - 65
			pbMinimizeButton.Top = 15
			pbMaximizeButton.Left = Me.Width - 46
			pbMaximizeButton.Top = 15
			pbRestoreButton.Left = pbMaximizeButton.Left
			pbRestoreButton.Top = 15
			pbCloseButton.Left = Me.Width - 29
			pbCloseButton.Top = 15
			pbTopButtonSeparators.Left = pbMenuButton.Left + pbMenuButton.Width + 1
			pbTopButtonSeparators.Top = 15

			pbLookItUpBabyLogo.Left = Me.Width / 2 - pbLookItUpBabyLogo.Width / 2
			pbLookItUpBabyLogo.Top = 0

			pbProLogo.Visible = False

			tbTerm.Width = Me.Width - 100
			tbTerm.Top = 35
			tbTerm.Left = 10

			' The small wait picture is drawn as a square inside the right end of the text box,
			' and the search button as a square just past it.
			SmallWaitPicture.Top = tbTerm.Top + 1
			SmallWaitPicture.Height = tbTerm.Height - 3
			SmallWaitPicture.Width = SmallWaitPicture.Height
			SmallWaitPicture.Left = tbTerm.Left + tbTerm.Width - SmallWaitPicture.Width
			SmallWaitPicture.BringToFront()
			pbSearchBtn.Height = tbTerm.Height - 1
			pbSearchBtn.Width = pbSearchBtn.Height
			pbSearchBtn.Top = tbTerm.Top + 1
			pbSearchBtn.Left = tbTerm.Left + tbTerm.Width

			btnBack.Left = Me.Width - 57
			btnBack.Top = 37
			btnForward.Left = Me.Width - 34
			btnForward.Top = 37

			'Tabside
			Dim iFreeWidth As Integer = Me.Width - 2
			' For a 450-wide form, the free width is 448 and the tab width is 442 / 4 = 110.5,
			' stored as 110. The lefts come to 1, 113, 225 and 337, and each separator sits at
			' left + 110.
			Dim iTabWidth As Integer = (iFreeWidth - 6) / 4
			For i As Integer = 1 To 4
				' Tabs start at quarters of the inner width, leaving a 2-pixel gap after each tab
				' for its separator.
				_collTabLabels.Item(i).Left = 1 + (i - 1) * (Me.Width - 2) / 4
				_collTabLabels.Item(i).Top = 73
				_collTabLabels.Item(i).Width = iTabWidth

				_collTabSeparator.Item(i).Left = _collTabLabels.Item(i).Left + iTabWidth
				_collTabSeparator.Item(i).Top = 73

			Next
			' The last tab stretches to the right edge to absorb rounding; with a 450-wide form it
			' becomes 450 - 337 - 1 = 112.
			_collTabLabels.Item(4).Width = Me.Width - _collTabLabels.Item(4).Left - 1

			Dim baseTop As Integer = 100
			pbTopBrowserShade.Top = baseTop
			pbTopBrowserShade.Width = Me.Width - 2 - 16
			Browser.Left = 1
			Browser.Top = baseTop + 1
			' Leaves a 25-pixel footer below the browser for the social buttons, the explanation
			' label and the size grip.
			Browser.Height = Me.Height - (baseTop + 26)
			Browser.Width = Me.Width - 2

			lblExplanation.Top = Me.Height - 15
			lblExplanation.Left = 60

			pbFacebook.Top = Me.Height - 20
			pbFacebook.Left = 15
			pbFbTwtSeparator.Top = Me.Height - 18
			pbFbTwtSeparator.Left = 34

			pbTwitter.Top = pbFacebook.Top
			pbTwitter.Left = 39

			pbSizeGrip.Left = Me.Width - pbSizeGrip.Width - 3
			pbSizeGrip.Top = Me.Height - pbSizeGrip.Height

			' Centers the large wait picture over the browser area.
			WaitPicture.Top = CType(Browser.Top + Browser.Height / 2 - WaitPicture.Height / 2, Integer)
			WaitPicture.Left = CType(Browser.Left + Browser.Width / 2 - WaitPicture.Width / 2, Integer)
			WaitPicture.BringToFront()

			' Only these two offsets are scaled by the DPI coefficient; every other position is in
			' raw pixels.
			pbMoveTabRightBtn.Left = Me.Width - 30 * dpiScale
			pbMoveTabLeftBtn.Left = Me.Width - 43 * dpiScale

			' The progress bar overlays the search text box, inset by one pixel.
			pbCaptureProgress.Width = tbTerm.Width - 2
			pbCaptureProgress.Height = tbTerm.Height - 1

			pbCaptureProgress.Left = tbTerm.Left + 1
			pbCaptureProgress.Top = tbTerm.Top + 1


			If _currentGUIMode = PelbenorGuiMode.Full Then
				_drawRoundedRegion()
			End If

			' The size is recorded only in Full mode, so the small limited layout never replaces
			' the size that Full mode restores.
			If _currentGUIMode = PelbenorGuiMode.Full Then _lastFormSize = New Drawing.Point(Me.Width, Me.Height)

		Catch ex As Exception
			LogException(Me.GetType(), System.Reflection.MethodBase.GetCurrentMethod, ex, True)
		Finally
			Log("Exit PelbenorForm::Resize")
		End Try

	End Sub

#Region "Overriden events"

	Private Sub PelbenorForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
		Log("PelbenorForm shown")
		tbTerm.Focus()
		tbTerm.Focus()
		Me.Focus()
		' The Words tab becomes the active tab each time the form is shown.
		_activeTabLabel = lblTabWords
	End Sub

#End Region

#Region "Browser Control"

	Private Sub Browser_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles Browser.Navigating
		' Matches both http and https. The link opens in the system's default handler and is
		' cancelled here, so the embedded page stays; other schemes load in the browser.
		If e.Url.Scheme.ToUpper.StartsWith("HTTP") Then
			If e.Url.AbsoluteUri = "http://cdn.gigya.com/wildfire/do_not_delete.htm" Then 'A workaround to avoid facebook error during login init 
				Return
			End If
			Process.Start(e.Url.AbsoluteUri)
			e.Cancel = True
		End If
	End Sub

#End Region

#Region "Back button"

	Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
		' Back and forward history belong to RetrievalManager, not to the browser control.
		RetrievalManager.Instance.HistoryBack()
	End Sub

#End Region

#Region "Forward button"

	Private Sub btnForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnForward.Click
		RetrievalManager.Instance.HistoryForward()
	End Sub

#End Region

	Private Sub PictureBox3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		PelbenorForm_MouseDown(sender, e)
	End Sub

	Private Sub PictureBox3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		PelbenorForm_MouseMove(sender, e)
	End Sub

	''' <summary>
	''' Mouse events from the header pictures go to the form's handlers, so the header works as a
	''' drag handle.
	''' </summary>
	Private Sub pbLogoBackground_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbLogoBackground.MouseDown
		PelbenorForm_MouseDown(sender, e)
	End Sub

	Private Sub pbLogoBackground_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbLogoBackground.MouseMove
		PelbenorForm_MouseMove(sender, e)
	End Sub

	Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		PelbenorForm_MouseDown(sender, e)
	End Sub

	Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		PelbenorForm_MouseMove(sender, e)
	End Sub

	Private Sub pbLookItUpBabyLogo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbLookItUpBabyLogo.MouseDown
		PelbenorForm_MouseDown(sender, e)
	End Sub

	Private Sub pbLookItUpBabyLogo_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbLookItUpBabyLogo.MouseMove
		PelbenorForm_MouseMove(sender, e)
	End Sub

	Private Sub pbCloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbCloseButton.Click
		Me.Hide()
		Me.Opacity = 0
		' Close also empties the page and the term and stops retrieval; minimize keeps the
		' content.
		Browser.Document.Body.InnerHtml = ""
		tbTerm.Clear()
		RetrievalManager.Instance.CancelRetrieval()
	End Sub

	Private Sub pbMinimizeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbMinimizeButton.Click
		Me.Hide()
		Me.Opacity = 0
		RetrievalManager.Instance.CancelRetrieval()
	End Sub

	Private Sub pbMenuButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbMenuButton.MouseDown
		Dim menuLocation As New Point(pbMenuButton.Left, pbMenuButton.Top + pbMenuButton.Height)
		' The menu point is in this form's client coordinates, just below the menu button.
		MainForm.PelbenorContextMenu.Show(Me, menuLocation)
	End Sub

	Private Sub pbSizeGrip_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbSizeGrip.MouseDown
		' Set flag to True for resizing
		If e.Button = Windows.Forms.MouseButtons.Left Then
			If _bResizeFlag = False Then
				_bResizeFlag = True
			End If
		End If
		' Only the left button starts a grip resize; the flag stays set until MouseUp.
		_resizeMouseDownLocation = e.Location
	End Sub

	Private Sub pbSizeGrip_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbSizeGrip.MouseMove
		PelbenorForm_MouseMove(sender, e)
	End Sub

	Private Sub pbSizeGrip_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbSizeGrip.MouseUp
		' Ends the grip resize and runs a final layout at the size where the drag stopped.
		_bResizeFlag = False
		PelbenorForm_Resize(sender, e)
	End Sub

	Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbSearchBtn.Click
		_startNewRetrieval(tbTerm.Text, True)
	End Sub

	Private Sub Browser_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Browser.PreviewKeyDown
		' Comparison binds tighter than And, so this means Control held and the key is C.
		If e.Control And e.KeyCode = Keys.C Then
			If Not Browser.Document Is Nothing Then
				' Reads the selection through the browser's late-bound DOM and puts its text on
				' the clipboard, with True so the text stays after the application exits.
				Dim ieDom As Object = Browser.Document.DomDocument
				Dim selection As Object = ieDom.selection
				Dim range As Object = selection.createRange
				If Not range Is Nothing AndAlso Not range.text Is Nothing Then
					Clipboard.SetDataObject(range.text, True)
				End If
			End If
		End If
	End Sub

	Private Sub _moveCurrentTab(ByVal aDirection As Directions)
		' Steps the active tab's tag number by one; from tag 4 going right, key 5 is absent, so
		' nothing happens.
		Dim iTab As Integer = CInt(_activeTabLabel.Tag) + If(aDirection = Directions.Left, -1, 1)
		If _collTabLabels.ContainsKey(iTab) Then tabLabel_Click(_collTabLabels(iTab), EventArgs.Empty)
	End Sub

	Private Sub pbMoveTabLeftBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbMoveTabLeftBtn.Click
		_moveCurrentTab(Directions.Left)
	End Sub

	Private Sub pbMoveTabRightBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbMoveTabRightBtn.Click
		_moveCurrentTab(Directions.Right)
	End Sub

	''' <summary>
	''' Page HTML keyed by tab tag and term, such as "2:apple".
	''' </summary>
	Private _collCachedTabHTMLContents As Generic.Dictionary(Of String, String)

	Private Sub _initResultsCache()
		_collCachedTabHTMLContents = New Generic.Dictionary(Of String, String)
	End Sub

	Private Function _cachedResultsAvailable()
		Return False
	End Function

	Private Function _getCachedResults() As String
		' Returns "" both when the key is missing and when the stored page is empty.
		If _collCachedTabHTMLContents.ContainsKey(_getCachedResultsKey()) AndAlso _collCachedTabHTMLContents.Item(_getCachedResultsKey()) <> "" Then
			Return _collCachedTabHTMLContents.Item(_getCachedResultsKey())
		Else
			Return ""
		End If
	End Function

	Private Function _getCachedResultsKey() As String
		Return _activeTabLabel.Tag & ":" & tbTerm.Text
	End Function

	''' <summary>
	''' Stores the page currently in the browser under the given tab's key; picture and video tabs
	''' are skipped when their wall settings are on, and only pages containing "class=definition"
	''' are stored.
	''' </summary>
	Private Sub _addResultsToCache(ByVal objTabToCache As Label)
		If (objTabToCache Is lblTabPictures And Settings.Instance.UseCoolirisWallPictures) _
				Or (objTabToCache Is lblTabVideo And Settings.Instance.UseCoolirisWallVideo) Then
			Return
		End If

		If Browser.Document.Body.InnerHtml IsNot Nothing AndAlso Browser.Document.Body.InnerHtml.Contains("class=definition") Then
			Dim cacheKey As String = objTabToCache.Tag & ":" & tbTerm.Text


			If _collCachedTabHTMLContents.ContainsKey(cacheKey) Then
				_collCachedTabHTMLContents.Item(cacheKey) = Browser.Document.Body.InnerHtml
			Else
				_collCachedTabHTMLContents.Add(cacheKey, Browser.Document.Body.InnerHtml)
			End If

		End If
	End Sub

	Public Sub ClearCachedResults()
		_collCachedTabHTMLContents.Clear()
	End Sub

	Private Sub PelbenorForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Select Case e.KeyCode
			Case Keys.F5
				' F5 repeats the current search without clearing the cache, and does nothing for
				' an empty term.
				If tbTerm.Text <> "" Then
					_startNewRetrieval(tbTerm.Text, False)
				End If
		End Select
	End Sub

	Private Sub lblFeedback_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
		Process.Start(Settings.Instance.BaseWebURL & "feedback/")
	End Sub

	Private Sub pbFacebook_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Process.Start("http://www.facebook.com/pages/ExamplePage/100000000000")
	End Sub

	Private Sub pbTwitter_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Process.Start("http://twitter.com/ExampleHandle")
	End Sub

	''' <summary>
	''' Toggles between maximized and normal and swaps the maximize and restore buttons so only the
	''' one that fits the new state shows.
	''' </summary>
	Private Sub Maximize_Restore(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbLookItUpBabyLogo.DoubleClick, pbMaximizeButton.Click, pbLogoBackground.DoubleClick, pbRestoreButton.Click
		If Me.WindowState = FormWindowState.Maximized Then
			Me.WindowState = FormWindowState.Normal
			pbRestoreButton.Visible = False
			pbMaximizeButton.Visible = True
			PelbenorForm_Resize(Nothing, Nothing)
		Else
			Me.WindowState = FormWindowState.Maximized
			pbRestoreButton.Visible = True
			pbMaximizeButton.Visible = False
			PelbenorForm_Resize(Nothing, Nothing)
		End If
	End Sub

#Region "GUI modes"

	Public Property GUIMode() As PelbenorGuiMode
		Get
			Return _currentGUIMode
		End Get
		Set(ByVal value As PelbenorGuiMode)
			' Setting the mode applies it immediately, including size, opacity, region and control
			' visibility.
			_currentGUIMode = value
			_configureFormGUI()
		End Set
	End Property

	Public WriteOnly Property LimitedModeStartingPosition() As Drawing.Point
		Set(ByVal value As Drawing.Point)
			_startingPosition = value
		End Set
	End Property

	Private Sub _configureFormGUI()

		Select Case _currentGUIMode
			Case PelbenorGuiMode.Full
				' Restores the last full-mode size; the layout call then redraws the rounded
				' region.
				Me.Width = _lastFormSize.X
				Me.Height = _lastFormSize.Y
				Me.Opacity = 1
				PelbenorForm_Resize(Nothing, Nothing)
			Case PelbenorGuiMode.Limited
				Me.Browser.Top = 10
				' The limited popup is a 140-high strip, with the browser raised to the top 10
				' pixels down so it covers the hidden header.
				Me.MinimumSize = New System.Drawing.Size(200, 140)
				Me.Browser.BringToFront()

				Me.Height = 140
				Me.Browser.Height = Me.Height - 10

				Me.StartPosition = Windows.Forms.FormStartPosition.Manual
				Me.Location = _startingPosition
				Me.Opacity = 0.9
				' The rounded outline is dropped so the popup is a plain rectangle.
				Me.Region = Nothing
			Case Else
		End Select

		' Runs for every mode; any mode other than Full hides the listed full-mode controls.
		_toggleFullModeControlsVisibility()
	End Sub

	Private Sub _toggleFullModeControlsVisibility()
		Dim visibleOrNotControls As Boolean = _currentGUIMode = PelbenorGuiMode.Full

		pbLogoBackground.Visible = visibleOrNotControls
		pbLookItUpBabyLogo.Visible = visibleOrNotControls

		pbMaximizeButton.Visible = visibleOrNotControls
		pbMinimizeButton.Visible = visibleOrNotControls
		pbMenuButton.Visible = visibleOrNotControls

		pbFacebook.Visible = visibleOrNotControls
		pbTwitter.Visible = visibleOrNotControls


		pbSizeGrip.Visible = visibleOrNotControls
		tbTerm.Visible = visibleOrNotControls
		btnBack.Visible = visibleOrNotControls
		btnForward.Visible = visibleOrNotControls
		pbSearchBtn.Visible = visibleOrNotControls
		pbMoveTabLeftBtn.Visible = visibleOrNotControls
		pbMoveTabRightBtn.Visible = visibleOrNotControls
		SmallWaitPicture.Visible = visibleOrNotControls
	End Sub

#End Region

	Private Sub pbFacebook_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbFacebook.Click
		Process.Start("http://www.facebook.com/?ref=logo#!/pages/ExamplePage/100000000000?ref=ts")
	End Sub

	Private Sub pbTwitter_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbTwitter.Click
		Process.Start("http://twitter.com/examplehandle")
	End Sub

	Private Sub pbCaptureProgress_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbCaptureProgress.Click
		pbCaptureProgress.Visible = False
	End Sub

	Private Sub btnBack_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnBack.MouseDown
		' The pressed and unpressed images are swapped by key, so the image list must hold these
		' exact names.
		btnBack.ImageKey = "left_button_pressed"
	End Sub

	Private Sub btnBack_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnBack.MouseUp
		btnBack.ImageKey = "left_button"
	End Sub

	Private Sub btnForward_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnForward.MouseUp
		btnForward.ImageKey = "right_button"
	End Sub

	Private Sub btnForward_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnForward.MouseDown
		btnForward.ImageKey = "right_button_pressed"
	End Sub

	Private Sub pbSearchBtn_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbSearchBtn.MouseDown
		pbSearchBtn.Image = ImgListSearchBtn.Images.Item("search_button_pressed")
		' Forces the pressed image to paint before the click handler starts the search.
		Application.DoEvents()
	End Sub

	Private Sub pbSearchBtn_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbSearchBtn.MouseUp
		pbSearchBtn.Image = ImgListSearchBtn.Images.Item("search_button")
		Application.DoEvents()
	End Sub

	Private Sub lblWords_Click(ByVal sender As Object, ByVal e As System.EventArgs)

	End Sub

	Private Sub tabLabel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblTabWords.Paint, lblTabVideo.Paint, lblTabPictures.Paint, lblTabSounds.Paint
		' Draws the tab image 20 pixels wider than the label, then the caption centered within
		' lblTabWords' size, in gray for the active tab and whitesmoke for the others.
		e.Graphics.DrawImage(sender.Image, 0, 0, sender.Width + 20, sender.Height)
		Dim sizeOfText As SizeF = e.Graphics.MeasureString(sender.Text, sender.Font)
		Dim textBrush As Brush = Brushes.WhiteSmoke
		If sender.tag = _activeTabLabel.Tag Then
			textBrush = Brushes.Gray
		End If
		e.Graphics.DrawString(sender.Text, sender.Font, textBrush, (lblTabWords.Width - sizeOfText.Width) / 2, (lblTabWords.Height - sizeOfText.Height) / 2)
	End Sub

	Private Sub tabLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblTabWords.MouseDown, lblTabVideo.MouseDown, lblTabPictures.MouseDown, lblTabSounds.MouseDown
		Dim currentLabel As Label = sender
		' Gives an inactive tab the active image while pressed; tabLabel_Click then restyles every
		' tab.
		If currentLabel.Tag <> _activeTabLabel.Tag AndAlso currentLabel.ImageKey = "inactive" Then
			currentLabel.ImageKey = "active"
		End If
	End Sub

	Private Sub tabLabel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblTabWords.MouseMove, lblTabVideo.MouseUp, lblTabPictures.MouseUp, lblTabSounds.MouseUp
	End Sub

	Private _collTabLabels As Dictionary(Of Integer, Label)
	Private _collTabSeparator As Dictionary(Of Integer, PictureBox)

	Private Sub tabLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTabWords.Click, lblTabVideo.Click, lblTabPictures.Click, lblTabSounds.Click
		Dim clickedLabel As Label = sender
		' The previous tab is remembered before the switch, because the browser still shows that
		' tab's page and it is cached below.
		_lastSelectedTabLabel = _activeTabLabel
		_activeTabLabel = clickedLabel

		For Each tabControl As Label In _collTabLabels.Values
			If tabControl.Tag = _activeTabLabel.Tag Then
				tabControl.ImageKey = "active"
				tabControl.ForeColor = Color.Gray
			Else
				tabControl.ImageKey = "inactive"
				tabControl.ForeColor = Color.Red
			End If
		Next

		If _lastSelectedTabLabel IsNot Nothing Then
			_addResultsToCache(_lastSelectedTabLabel)
		End If

		If _cachedResultsAvailable() Then
			Browser.Document.Body.InnerHtml = _getCachedResults()
			_performResizeOfHtmlContents()
			RetrievalManager.Instance.CancelRetrieval()
		ElseIf tbTerm.Text <> "" Then
			' With no cached page, the current term is retrieved again for the new tab, keeping
			' the cache; an empty term leaves the browser as it is.
			_startNewRetrieval(tbTerm.Text, False)
		End If

	End Sub

	''' <summary>
	''' Tags "1" to "4" become the Integer keys 1 to 4, which the layout loop in PelbenorForm_Resize
	''' indexes directly.
	''' </summary>
	Private Sub _initializeTabControls()
		_collTabLabels = New Dictionary(Of Integer, Label)
		_collTabLabels.Add(lblTabWords.Tag, lblTabWords)
		_collTabLabels.Add(lblTabVideo.Tag, lblTabVideo)
		_collTabLabels.Add(lblTabPictures.Tag, lblTabPictures)
		_collTabLabels.Add(lblTabSounds.Tag, lblTabSounds)

		_collTabSeparator = New Dictionary(Of Integer, PictureBox)
		_collTabSeparator.Add(1, pbTabSeparator1)
		_collTabSeparator.Add(2, pbTabSeparator2)
		_collTabSeparator.Add(3, pbTabSeparator3)
		' A zero-size fourth separator lets the layout loop index separators 1 to 4 the same way
		' as the tabs.
		Dim pbFakeLastSeparator As New PictureBox
		pbFakeLastSeparator.Width = 0
		pbFakeLastSeparator.Height = 0
		_collTabSeparator.Add(4, pbFakeLastSeparator)

		_lastSelectedTabLabel = Nothing
		_activeTabLabel = lblTabWords
	End Sub


	Private Sub pbTwitter_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbTwitter.MouseEnter
		pbTwitter.Image = imgListSNButtons.Images.Item("twt_mouseover")
	End Sub

	Private Sub pbFacebook_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbFacebook.MouseEnter
		pbFacebook.Image = imgListSNButtons.Images.Item("fb_mouseover")
	End Sub

	Private Sub pbFacebook_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbFacebook.MouseLeave
		pbFacebook.Image = imgListSNButtons.Images.Item("fb")
	End Sub

	Private Sub pbTwitter_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbTwitter.MouseLeave
		pbTwitter.Image = imgListSNButtons.Images.Item("twt")
	End Sub

	Private Sub pbMenuButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbMenuButton.MouseEnter, pbMinimizeButton.MouseEnter, pbMaximizeButton.MouseEnter, pbCloseButton.MouseEnter, pbRestoreButton.MouseEnter
		Dim topButton As PictureBox = sender
		' Each top button's Tag indexes its hover image and Tag minus 1 its normal image, so for
		' Tag 3 the hover image is at 3 and the normal one at 2.
		topButton.Image = imgListTopButtons.Images.Item(CInt(topButton.Tag))
	End Sub

	Private Sub pbMenuButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbMenuButton.MouseLeave, pbMinimizeButton.MouseLeave, pbMaximizeButton.MouseLeave, pbCloseButton.MouseLeave, pbRestoreButton.MouseLeave
		Dim topButton As PictureBox = sender
		topButton.Image = imgListTopButtons.Images.Item(CInt(topButton.Tag - 1))
	End Sub
#End Region

#End Region

End Class
