''' <summary>
''' Form hosting a web browser; on each show it refreshes the page and reports InviteDialogOpened to
''' the server with empty details.
''' </summary>
Public Class frmInviteFriends

    Private Sub frmInviteFriends_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub frmInviteFriends_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        WebBrowser1.Refresh()
        ServerCommunicator.Instance().ReportEvent(ServerCommunicator.EnumPelbenorEvents.InviteDialogOpened, "")
    End Sub
End Class
