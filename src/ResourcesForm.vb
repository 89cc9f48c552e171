' Routes clicks on three labels and the first tab page to handlers with empty bodies, so none of
' these clicks performs any action.
#Region "header, import"
Imports System.Net.NetworkInformation
Imports Microsoft.Win32
Imports System.IO.IsolatedStorage
Imports Miscellaneous
#End Region

''' <summary>
''' Each Handles clause needs a WithEvents control field with that exact name, so renaming a control
''' without updating its clause breaks compilation.
''' </summary>
Public Class ResourcesForm

    Private Sub lblClosePelbenorQuestion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblClosePelbenorQuestion.Click

    End Sub

    Private Sub lblUpgradeOfferTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUpgradeOfferTitle.Click

    End Sub

    Private Sub lblVideo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblVideo.Click

    End Sub

    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Click

    End Sub
End Class
