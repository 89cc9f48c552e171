' Stands in for the rendering engine behind Mono's System.Windows.Forms.WebBrowser (the engine that
' Mono.WebBrowser loads from the assembly mono-webkit when MONO_BROWSER_ENGINE=webkit). It keeps the HTML
' it is given, fetches http pages with WebRequest, records script calls, runs no JavaScript, and shows
' the body text and the recorded calls in a read-only TextBox. mono-webkit.dll (Emit/) adds IWebBrowser.
Imports System.Windows.Forms
Imports Mono.WebBrowser
Imports Mono.WebBrowser.DOM

Public Class Engine
	Implements INavigation
	Public Event LoadStarted As LoadStartedEventHandler
	Public Event LoadCommited As LoadCommitedEventHandler
	Public Event LoadFinished As LoadFinishedEventHandler
	Friend ReadOnly Page As New Doc(Me)
	Public ReadOnly Property Document As IDocument = Page
	Public ReadOnly Property Navigation As INavigation = Me
	Public ReadOnly Property Initialized As Boolean = True
	Public ReadOnly Property Window As IWindow
	Public Property Offline As Boolean
	Private _ctl As WebBrowser, _box As TextBox, _cancelled As Boolean, _navs As Integer

	Public Function Load(handle As IntPtr, width As Integer, height As Integer) As Boolean
		_ctl = TryCast(Control.FromHandle(handle), WebBrowser)
		If _ctl Is Nothing Then Return True
		_box = New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill, .BackColor = Drawing.Color.White}
		_ctl.Controls.Add(_box)
		' The host wires its handlers after Load returns, so the first document is announced later.
		_ctl.BeginInvoke(New MethodInvoker(Sub() If _navs = 0 Then Finish(Page.Url)))
		Return True
	End Function

	Friend Sub Repaint()
		If _box IsNot Nothing Then _box.Text = Page.ShownText().Replace(vbLf, vbCrLf)
	End Sub

	Public Sub Go(url As String) Implements INavigation.Go
		Go(url, LoadFlags.None)
	End Sub

	Public Sub Go(url As String, flags As LoadFlags) Implements INavigation.Go
		If url = "" Then url = "about:blank"
		Dim u As Uri = Nothing
		If Not Uri.TryCreate(url, UriKind.Absolute, u) Then Return
		_navs += 1
		' Mono does not hand e.Cancel back, so a handler added after the host's reads it.
		If _ctl IsNot Nothing Then
			RemoveHandler _ctl.Navigating, AddressOf OnNavigating
			AddHandler _ctl.Navigating, AddressOf OnNavigating
		End If
		_cancelled = False
		Dim e As New LoadStartedEventArgs(url, "")
		RaiseEvent LoadStarted(Me, e)
		If _cancelled OrElse e.Cancel Then
			Finish(Page.Url)
		ElseIf Not u.Scheme.StartsWith("http") Then
			Show(url, "")
		ElseIf _ctl Is Nothing Then
			Show(url, Fetch(url))
		Else
			Dim n = _navs
			Threading.ThreadPool.QueueUserWorkItem(Sub()
													   Dim html = Fetch(url)
													   _ctl.BeginInvoke(New MethodInvoker(Sub() If n = _navs Then Show(url, html)))
												   End Sub)
		End If
	End Sub

	Private Sub OnNavigating(sender As Object, e As WebBrowserNavigatingEventArgs)
		_cancelled = e.Cancel
	End Sub

	Private Shared Function Fetch(url As String) As String
		Try
			Using r = Net.WebRequest.Create(url).GetResponse(), s As New IO.StreamReader(r.GetResponseStream())
				Return s.ReadToEnd()
			End Using
		Catch ex As Exception
			Return "<body>" & Net.WebUtility.HtmlEncode(url & ": " & ex.Message) & "</body>"
		End Try
	End Function

	Private Sub Show(url As String, html As String)
		Page.Url = url
		Page.Replace(0, Page.Html.Length, html, False)
		RaiseEvent LoadCommited(Me, New LoadCommitedEventArgs(url))
		Finish(url)
	End Sub

	Private Sub Finish(url As String)
		RaiseEvent LoadFinished(Me, New LoadFinishedEventArgs(url))
	End Sub

	Public Sub Reload() Implements INavigation.Reload
		Go(Page.Url)
	End Sub

	Public Sub Reload(o As ReloadOption) Implements INavigation.Reload
		If Page.Url.StartsWith("http") Then Go(Page.Url) Else Finish(Page.Url) ' Mono refreshes a control whose form a modal dialog disables: keep a page given as text.
	End Sub

	Public Function Back() As Boolean Implements INavigation.Back, INavigation.Forward
		Return False
	End Function

	Public Sub GoIndex(index As Integer) Implements INavigation.Go
	End Sub

	Public Sub GoIndex(index As Integer, relative As Boolean) Implements INavigation.Go
	End Sub

	Public Sub Home() Implements INavigation.Home, INavigation.Stop
	End Sub

	Public ReadOnly Property CanGoBack As Boolean Implements INavigation.CanGoBack, INavigation.CanGoForward
	Public ReadOnly Property HistoryCount As Integer Implements INavigation.HistoryCount
End Class
