Public Class RegistrationForm

    ''' <summary>
    ''' Opens the product site's registration page in the default browser, as Feedback does.
    ''' </summary>
    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Try
            Diagnostics.Process.Start(Settings.Instance.BaseWebURL & "register")
        Catch ex As Exception
            Utils.LogException(Me.GetType, System.Reflection.MethodBase.GetCurrentMethod, ex, False)
        End Try
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
