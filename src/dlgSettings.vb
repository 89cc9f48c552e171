' Shows the program's settings in a dialog. On load it copies values from the Settings singleton
' into its controls in this order: language lists, source lists, GUI languages, general options,
' then proxy fields. The user edits two pairs of add/remove lists (target languages and retrieval
' sources), checkboxes, a hotkey choice and proxy fields. Nothing is written back until OK, which
' runs the save helpers in a fixed order and then applies the chosen GUI culture to two other
' forms. Cancel closes without touching Settings.
Imports System.Threading

Public Class dlgSettings

    Private Const ORIGINAL_WIDTH As Integer = 429
    Private Const ORIGINAL_HEIGHT As Integer = 342

    Private _dpiCoefficient As Double

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub dlgSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The window size is logged both before and after the lists are filled, so any change
        ' caused by loading shows in the log.
        Utils.Log("Settings Window Dimensions: " & Width & ":" & Height)

        _dpiCoefficient = Utils.GetDPICoefficient

        _loadLanguageLists()
        _loadSourcesLists()
        _loadSupportedGUILanguages()
        _loadSettings()
        _loadConnectionSettings()

        Utils.Log("Settings Window Dimensions: " & Width & ":" & Height)
    End Sub

    Private Sub _loadSupportedGUILanguages()
        ' The list displays each locale's LanguageInNative, but the items stay Utils.Locale
        ' objects; _saveGUILanguageAndUpdateGUI later reads LanguageCode back from SelectedItem.
        cbGUILanguage.DisplayMember = "LanguageInNative"
        cbGUILanguage.Items.Clear()

        For Each la As Utils.Locale In Utils.SupportedGUILocales
            cbGUILanguage.Items.Add(la)
            ' The current UI culture's two-letter code picks the initial item. With no match,
            ' the first one is selected.
            If (la.LanguageCode = Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName) Then
                ' The item just added is the last one, so Count - 1 is its index.
                cbGUILanguage.SelectedIndex = cbGUILanguage.Items.Count - 1
            End If
        Next
        If cbGUILanguage.SelectedIndex < 0 Then cbGUILanguage.SelectedIndex = 0
    End Sub

    Private Sub _loadSettings()
        cbUseCoolirisWallVideo.Checked = Settings.Instance.UseCoolirisWallVideo
        cbUseCoolirisWallPictures.Checked = Settings.Instance.UseCoolirisWallPictures
        cbExpandFirstDefinition.Checked = Settings.Instance.ExpandFirstDefinition
        cbShowSplashScreen.Checked = Settings.Instance.ShowSplashScreen
        cbShowWikiStubs.Checked = Settings.Instance.ShowStubs
        cbShowUnsupportedProgramWarning.Checked = Settings.Instance.ShowUnsupportedProgramWarning
        cbStartWithWindows.Checked = Settings.Instance.StartWithWindows
        ' Index 0 is Control, 1 is Shift and 2 is Menu (the Alt key). Any other stored value
        ' leaves the combo's selection untouched. This mapping must match the Select Case in
        ' _saveSettings.
        Select Case Settings.Instance.CaptureHotKey
            Case Keys.ControlKey
                cbHotKey.SelectedIndex = 0
            Case Keys.ShiftKey
                cbHotKey.SelectedIndex = 1
            Case Keys.Menu
                cbHotKey.SelectedIndex = 2
        End Select
    End Sub

    Private Sub _loadConnectionSettings()
        cbUseProxy.Checked = Settings.Instance.UseProxy
        ' The box is checked only when a username is stored. A stored password with an empty
        ' username shows it unchecked.
        cbProxyRequiresPassword.Checked = Settings.Instance.ProxyUsername <> ""
        tbProxyUserName.Text = Settings.Instance.ProxyUsername
        tbProxyPassword.Text = Settings.Instance.ProxyPassword
        tbProxyAddress.Text = Settings.Instance.ProxyAddress
        tbProxyPort.Text = CStr(Settings.Instance.ProxyPort)

        ' Setting Checked to a value it already has raises no CheckedChanged, so the handler is
        ' called directly to sync which proxy fields are enabled.
        cbUseProxy_CheckedChanged(Nothing, Nothing)
    End Sub

    Private Sub _loadSourcesLists()
        _loadAvailableSources()
        _loadSelectedSources()
    End Sub

    Private Sub _loadAvailableSources()
        lbAvailableSources.Items.Clear()
        lbAvailableSources.DisplayMember = "DisplayName"

        Dim t As RetrieverClassAttribute
        For Each kvp As KeyValuePair(Of RegisteredRetrieverClassesEnum, Type) In RetrieverFactory.Instance.GetRegisteredRetrieverClasses
            ' Each list item is the type's RetrieverClassAttribute, looked up with inheritance,
            ' not the Type itself. The lists and _saveSources work with these attribute objects.
            t = CType(Attribute.GetCustomAttribute(kvp.Value, GetType(RetrieverClassAttribute), True), RetrieverClassAttribute)
            lbAvailableSources.Items.Add(t)
        Next
        ' Sorting by display text happens once the items are in.
        lbAvailableSources.Sorted = True
    End Sub

    Private Sub _loadSelectedSources()
        lbSelectedSources.Items.Clear()
        lbSelectedSources.DisplayMember = "DisplayName"

        ' Stored sources are added as they are. btnAddSource_Click's duplicate check compares
        ' DisplayName rather than references, so these still match entries from the available
        ' list.
        For Each source As Object In Settings.Instance.ActiveSources
            lbSelectedSources.Items.Add(source)
        Next

        lbSelectedSources.Sorted = True
    End Sub

    Private Sub _loadLanguageLists()
        _loadSelectedLanguages()
        _loadAvailableLanguages()
    End Sub

    Private Sub _loadSelectedLanguages()
        lbSelectedLanguages.Items.Clear()
        lbSelectedLanguages.DisplayMember = "Language"

        For Each sl As Utils.Locale In Settings.Instance.TargetLocales
            lbSelectedLanguages.Items.Add(sl)
        Next
        lbSelectedLanguages.Sorted = True
    End Sub

    Private Sub _loadAvailableLanguages()
        lbAllLanguages.Items.Clear()
        lbAllLanguages.DisplayMember = "Language"

        For Each locale As Utils.Locale In Utils.LocaleMap.Values
            'wiki doesn't support languages with 3 letters as code
            If locale.LanguageCode.Length = 2 Then
                lbAllLanguages.Items.Add(locale)
            End If
        Next
        lbAllLanguages.Sorted = True
    End Sub

    Private Sub _saveTargetLocales()
        ' The selected list replaces TargetLocales wholesale. Clearing first means removed
        ' languages disappear from Settings.
        Settings.Instance().TargetLocales.Clear()

        'also clear custom source locales in order to add only the locales in the current language
        Settings.Instance().ClearCustomSourceLocales()

        Dim l As Utils.Locale
        For Each l In lbSelectedLanguages.Items
            Settings.Instance().TargetLocales.Add(l)
            ' Each target locale is also registered as a custom source locale, right after the
            ' clear above.
            Settings.Instance().AddCustomSourceLocale(l)
        Next
    End Sub

    Private Sub _saveSources()
        ' A fresh VB Collection replaces ActiveSources entirely rather than editing the existing
        ' one.
        Dim c As New Collection
        Dim t As RetrieverClassAttribute
        For Each t In lbSelectedSources.Items
            c.Add(t)
        Next
        Settings.Instance().ActiveSources = c

        ' Retrievers are refreshed only after ActiveSources has been reassigned, so they see the
        ' new set.
        RetrieversManager.Instance().RefreshRetrievers()
    End Sub

    Private Sub _saveSettings()
        Try
            Settings.Instance().UseCoolirisWallVideo = cbUseCoolirisWallVideo.Checked
            Settings.Instance().UseCoolirisWallPictures = cbUseCoolirisWallPictures.Checked
            Settings.Instance().ShowStubs = cbShowWikiStubs.Checked
            Settings.Instance().StartWithWindows = cbStartWithWindows.Checked
            Settings.Instance().ShowSplashScreen = cbShowSplashScreen.Checked
            Settings.Instance().ExpandFirstDefinition = cbExpandFirstDefinition.Checked
            Settings.Instance().ShowUnsupportedProgramWarning = cbShowUnsupportedProgramWarning.Checked
            ' The previous key is kept so that monitoring restarts only when the hotkey actually
            ' changes.
            Dim oldHotKey As Integer = Settings.Instance().CaptureHotKey
            ' With no selection (index -1), the stored hotkey is left as it was.
            Select Case cbHotKey.SelectedIndex
                Case 0
                    Settings.Instance().CaptureHotKey = Keys.ControlKey
                Case 1
                    Settings.Instance().CaptureHotKey = Keys.ShiftKey
                Case 2
                    Settings.Instance().CaptureHotKey = Keys.Menu
            End Select
            If Settings.Instance().CaptureHotKey <> oldHotKey Then
                _restartHotKeyMonitoring()
            End If
            ' SaveSettings is reached only if nothing above threw. Any exception is logged, and OK
            ' carries on with the remaining save steps.
            Settings.Instance().SaveSettings()
        Catch ex As Exception
            Utils.Log("Exception in dlgSettings::_saveSettings: " & ex.Message)
        End Try

    End Sub

    Private Sub _saveConnectionSettings()
        Settings.Instance.UseProxy = cbUseProxy.Checked

        ' When the proxy is off, only the UseProxy flag changes; the stored address, port and
        ' credentials are kept.
        If cbUseProxy.Checked Then
            Settings.Instance.ProxyAddress = tbProxyAddress.Text
            ' A port that is not a number leaves the stored port unchanged.
            If IsNumeric(tbProxyPort.Text) Then Settings.Instance.ProxyPort = CInt(tbProxyPort.Text)
            If cbProxyRequiresPassword.Checked Then
                Settings.Instance.ProxyUsername = tbProxyUserName.Text
                Settings.Instance.ProxyPassword = tbProxyPassword.Text
            Else
                Settings.Instance.ProxyUsername = ""
                Settings.Instance.ProxyPassword = ""
            End If
        End If

        ' InvalidateProxy runs on every save, whether or not any proxy value changed.
        Settings.Instance.InvalidateProxy()

    End Sub

    Private Sub _restartHotKeyMonitoring()
        ' Monitoring is re-enabled using the current EnableHotkeyTextCapture flag, after
        ' CaptureHotKey has already been updated.
        HotKeyTextCaptureMonitor.Instance.EnableMonitoring(Settings.Instance().EnableHotkeyTextCapture)
    End Sub

    Private Sub _saveGUILanguageAndUpdateGUI()
        Utils.Log("in saveGUILanguageAndUpdateGUI")
        ' SelectedItem is accessed late-bound. Its two-letter LanguageCode builds the new GUI
        ' culture, which is then applied to the main form and the retrieval manager's form.
        Settings.Instance.GUICulture = New System.Globalization.CultureInfo(cbGUILanguage.SelectedItem.LanguageCode.ToString)
        My.Forms.MainForm.ApplyGUILanguage()
        RetrievalManager.Instance.frmPelbenor.ApplyGUILanguage()
    End Sub

#Region "Event handlers"

    Private Sub btnAddLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddLanguage.Click
        Dim l As Utils.Locale = CType(lbAllLanguages.SelectedItem, Utils.Locale)
        ' With nothing selected in the full list, the click does nothing.
        If l IsNot Nothing Then
            Dim i As Integer
            For i = 0 To lbSelectedLanguages.Items.Count - 1
                ' Duplicates are detected by the late-bound Language text, so a locale whose
                ' Language is already shown makes the handler exit without adding it.
                If lbSelectedLanguages.Items(i).Language = l.Language Then
                    Exit Sub
                End If
            Next
            lbSelectedLanguages.Items.Add(l)
        End If
    End Sub

    Private Sub btnRemoveLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveLanguage.Click
        Dim l As Utils.Locale = CType(lbSelectedLanguages.SelectedItem, Utils.Locale)
        lbSelectedLanguages.Items.Remove(l)
    End Sub

    Private Sub lbAllLanguages_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbAllLanguages.DoubleClick
        ' Double-clicking reuses the button handlers, so the same checks apply.
        btnAddLanguage_Click(sender, e)
    End Sub

    Private Sub lbSelectedLanguages_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbSelectedLanguages.DoubleClick
        btnRemoveLanguage_Click(sender, e)
    End Sub

    Private Sub btnAddSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSource.Click
        Dim t As RetrieverClassAttribute = CType(lbAvailableSources.SelectedItem, RetrieverClassAttribute)
        If t IsNot Nothing Then
            Dim i As Integer
            For i = 0 To lbSelectedSources.Items.Count - 1
                ' Same duplicate rule as for languages, this time comparing DisplayName.
                If lbSelectedSources.Items(i).DisplayName = t.DisplayName Then
                    Exit Sub
                End If
            Next
            lbSelectedSources.Items.Add(t)
        End If
    End Sub

    Private Sub lbAvailableSources_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbAvailableSources.DoubleClick
        btnAddSource_Click(sender, e)
    End Sub

    Private Sub btnRemoveSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveSource.Click
        ' SelectedIndex is -1 when nothing is selected, and RemoveAt would fail on it.
        If lbSelectedSources.SelectedIndex <> -1 Then
            lbSelectedSources.Items.RemoveAt(lbSelectedSources.SelectedIndex)
        End If
    End Sub

    Private Sub lbSelectedSources_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbSelectedSources.DoubleClick
        btnRemoveSource_Click(sender, e)
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link target comes from the localized resources and is opened with the system's
        ' default handler.
        Process.Start(Utils.GetResourceManager.GetString("lblStubExplanationURL.Text"))
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' At least one target language is required. Otherwise a message is shown, the dialog stays
        ' open and nothing is saved.
        If lbSelectedLanguages.Items.Count = 0 Then
            MessageBox.Show(Utils.GetResourceManager.GetString("lblNoLanguageSelected.Text"))
            Exit Sub
        End If

        Dim old As Cursor
        old = Cursor.Current
        ' The wait cursor covers all the save steps and is put back before the form closes.
        Cursor.Current = Cursors.WaitCursor

        ' Target locales are saved before sources and before SaveSettings in _saveSettings; the
        ' GUI language is applied last.
        _saveTargetLocales()
        _saveSources()
        _saveSettings()
        _saveConnectionSettings()
        _saveGUILanguageAndUpdateGUI()

        ' DialogResult is set before Close so the caller sees OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Utils.Log("Closing Settings Form. Me.Name = " & Me.Name)
        Cursor.Current = old
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dlgSettings_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Resources are reapplied to the form and to the hotkey items when the dialog is shown, so
        ' texts follow the current UI culture. The item order must still match indices 0 to 2.
        Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(dlgSettings))
        resources.ApplyResources(Me, "$this")
        resources.ApplyResources(Me.cbHotKey.Items, "cbHotKey.Items")

        ' The size follows the tab layout. With TabPage2 400 wide and TabControl1 300 high, the
        ' form becomes 420 by 400, and the button panel sits at top 310, right-aligned to the tab
        ' control's width.
        Me.Width = TabPage2.Width + 20
        Me.Height = TabControl1.Height + 100

        TableLayoutPanel1.Top = TabControl1.Height + 10
        TableLayoutPanel1.Left = TabControl1.Width - TableLayoutPanel1.Width

        ' Pending window messages are processed here, before the event is reported.
        Application.DoEvents()

        ' The SettingsShown event is reported with an empty payload every time the dialog is
        ' shown.
        ServerCommunicator.Instance().ReportEvent(ServerCommunicator.EnumPelbenorEvents.SettingsShown, "")
    End Sub

    Private Sub cbUseProxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbUseProxy.CheckedChanged
        tbProxyAddress.Enabled = cbUseProxy.Checked
        tbProxyPort.Enabled = cbUseProxy.Checked
        cbProxyRequiresPassword.Enabled = cbUseProxy.Checked
        ' Chained so the credential fields also follow the proxy box.
        cbProxyRequiresPassword_CheckedChanged(Nothing, Nothing)
    End Sub

    Private Sub cbProxyRequiresPassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbProxyRequiresPassword.CheckedChanged
        ' The credential fields are enabled only when both the proxy box and the password box are
        ' checked.
        tbProxyUserName.Enabled = cbUseProxy.Checked And cbProxyRequiresPassword.Checked
        tbProxyPassword.Enabled = cbUseProxy.Checked And cbProxyRequiresPassword.Checked
    End Sub

#End Region

End Class
