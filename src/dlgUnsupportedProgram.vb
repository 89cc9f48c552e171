''' <summary>
''' Warns the user that a program is unsupported: loading fills the message template with the name
''' from RetrievalManager, and OK stores the don't-show-again choice in Settings before closing.
''' </summary>
Public Class dlgUnsupportedProgram
    Private _programName As String = "'"

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        ' A checked box saves False, so the warning stays suppressed afterwards.
        Settings.Instance().ShowUnsupportedProgramWarning = Not cbDontShowAgain.Checked

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dlgUnsupportedProgram_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _programName = RetrievalManager.Instance().UnsupportedProgramName
        ' An empty name falls back to the label's generic wording.
        If _programName = "" Then _programName = lblThisProgram.Text

        lblMessage.Text = String.Format(lblMessageTemplate.Text, _programName)
    End Sub

    Private Sub dlgUnsupportedProgram_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

    End Sub
End Class
