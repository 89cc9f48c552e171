''' <summary>
''' Decides at construction whether the invite-a-friend prompt is shown for this query, then
''' increments the stored query count. The prompt is active when the total count, read before that
''' increment, is positive and divisible by NumQueriesBeforeInvite; a setting below 100 is raised to
''' 100. For example, with the setting at 100, a count of 200 activates the prompt and 150 does not.
''' When active, GetInviteScriptIfNeeded returns an HTML script snippet and reports that it was
''' shown. ResizeFormIfNeeded then grows the form in 20-pixel steps to 630, moves it to keep it
''' within the screen working area, and keeps the original height in a shared field that both
''' restore methods read back.
''' </summary>
Public Class InviteAFriendManager

    Private Const MINIMUM_HEIGHT_FOR_INVITEFRIENDS As Integer = 630
    Private Shared _originalFormHeight As Integer
    Private _isInviteActive As Boolean

    Public Sub New()
        _initializeConditions()
        Settings.Instance().IncrementNumQueries()

    End Sub

    Public Function GetInviteScriptIfNeeded() As String
        Dim sInviteScript As String = ""

        If _isInviteActive Then
            sInviteScript = "<div id='invixebox_div' width='100%' style='visibility:visible'>" & _
                                 "<script id=""invitebox-script"" type=""text/javascript"">   " & _
                                 "(function() { var ib = document.createElement('script'); " & _
                                 "ib.type = 'text/javascript'; ib.async = true;" & _
                                 "ib.src = ('https:' == document.location.protocol ? 'https://' : 'http://') + " & _
                                              "'invitebox.com/invitation/YOUR_INVITATION_ID/invitebox.js?key=YOUR_INVITEBOX_KEY'; " & _
                                 " var s = document.getElementsByTagName('script')[0]; s.parentNode.insertBefore(ib, s);" & _
                                "})();" & _
                                "</script></div>"

            ServerCommunicator.Instance().ReportEvent(ServerCommunicator.EnumPelbenorEvents.InviteShownInMainWindow, "")
        End If
        Return sInviteScript
    End Function


    Public Sub ResizeFormIfNeeded(ByVal form As PelbenorForm)

        If _isInviteActive And form.Height < MINIMUM_HEIGHT_FOR_INVITEFRIENDS Then

            _originalFormHeight = form.Height

            ' Move the form up if necessary
            If form.Top + MINIMUM_HEIGHT_FOR_INVITEFRIENDS > Screen.PrimaryScreen.WorkingArea.Size.Height - 20 Then
                form.Top = Screen.PrimaryScreen.WorkingArea.Size.Height - 20 - MINIMUM_HEIGHT_FOR_INVITEFRIENDS
            End If

            ' Animate the resizing
            For i As Integer = form.Height To MINIMUM_HEIGHT_FOR_INVITEFRIENDS Step 20
                form.Height = i
                form.PelbenorForm_Resize(Nothing, Nothing)
                Application.DoEvents()
            Next
            form.Height = MINIMUM_HEIGHT_FOR_INVITEFRIENDS
            form.PelbenorForm_Resize(Nothing, Nothing)
        Else
            _originalFormHeight = form.Height

        End If
    End Sub

    Public Sub ReturnOriginalFormSizeIfNeeded(ByVal form As PelbenorForm)
        form.Height = _originalFormHeight
        form.PelbenorForm_Resize(Nothing, Nothing)
    End Sub

    Private Sub _initializeConditions()
        ' Initialize the conditions used in the rest of the state machine.
        If Settings.Instance().TotalNumQueries > 0 And (Settings.Instance().TotalNumQueries Mod Settings.Instance().NumQueriesBeforeInvite = 0) Then
            If Settings.Instance().NumQueriesBeforeInvite < 100 Then
                Settings.Instance().NumQueriesBeforeInvite = 100
            End If
            _isInviteActive = True
        Else
            _isInviteActive = False
        End If

    End Sub

    Public Sub RestoreFormSize()
        RetrievalManager.Instance().frmPelbenor.Height = _originalFormHeight
        RetrievalManager.Instance().frmPelbenor.PelbenorForm_Resize(Nothing, Nothing)
    End Sub

End Class
