Public Class dlgAbout

    Private Sub dlgAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The resource text takes the version as {0}.
        lblVersion.Text = String.Format(lblVersion.Text, Settings.Instance.MyVersion)
    End Sub
End Class
