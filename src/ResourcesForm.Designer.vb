<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResourcesForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ResourcesForm))
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.lblLessLink = New System.Windows.Forms.Label
        Me.lblMoreLink = New System.Windows.Forms.Label
        Me.lblDidYouMean = New System.Windows.Forms.Label
        Me.lblExplanationTip = New System.Windows.Forms.Label
        Me.lblViewFullArticle = New System.Windows.Forms.Label
        Me.lblTableSeeInBrowser = New System.Windows.Forms.Label
        Me.lblHotkeyShift = New System.Windows.Forms.Label
        Me.lblHotkeyControl = New System.Windows.Forms.Label
        Me.lblHotkeyAlt = New System.Windows.Forms.Label
        Me.lblStubExplanationURL = New System.Windows.Forms.Label
        Me.lblEmptyRetrieversListMessage = New System.Windows.Forms.Label
        Me.lblServiceMessage = New System.Windows.Forms.Label
        Me.lblUpgradeDownloadFailed = New System.Windows.Forms.Label
        Me.lblUpgradeOfferTitle = New System.Windows.Forms.Label
        Me.lblUpgradeOffer = New System.Windows.Forms.Label
        Me.lblViewInBrowser = New System.Windows.Forms.Label
        Me.lblEmptyTermMessage = New System.Windows.Forms.Label
        Me.lblRemoveFavorite = New System.Windows.Forms.Label
        Me.lblAddFavorite = New System.Windows.Forms.Label
        Me.lblLessButtonAltText = New System.Windows.Forms.Label
        Me.lblMoreButtonAltText = New System.Windows.Forms.Label
        Me.lblCloseDialogCaption = New System.Windows.Forms.Label
        Me.lblClosePelbenorQuestion = New System.Windows.Forms.Label
        Me.lblNoLanguageSelected = New System.Windows.Forms.Label
        Me.lblSameAs = New System.Windows.Forms.Label
        Me.lblTranslations = New System.Windows.Forms.Label
        Me.lblStub = New System.Windows.Forms.Label
        Me.lblInternetNotFound = New System.Windows.Forms.Label
        Me.lblKeyword = New System.Windows.Forms.Label
        Me.lblNotFound = New System.Windows.Forms.Label
        Me.lblGiveMeMore = New System.Windows.Forms.Label
        Me.lblSounds = New System.Windows.Forms.Label
        Me.lblImages = New System.Windows.Forms.Label
        Me.lblVideo = New System.Windows.Forms.Label
        Me.lblWords = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.lblRhymes = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblCopyImage = New System.Windows.Forms.Label
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Name = "Label1"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblCopyImage)
        Me.TabPage1.Controls.Add(Me.lblLessLink)
        Me.TabPage1.Controls.Add(Me.lblMoreLink)
        Me.TabPage1.Controls.Add(Me.lblDidYouMean)
        Me.TabPage1.Controls.Add(Me.lblExplanationTip)
        Me.TabPage1.Controls.Add(Me.lblViewFullArticle)
        Me.TabPage1.Controls.Add(Me.lblTableSeeInBrowser)
        Me.TabPage1.Controls.Add(Me.lblHotkeyShift)
        Me.TabPage1.Controls.Add(Me.lblHotkeyControl)
        Me.TabPage1.Controls.Add(Me.lblHotkeyAlt)
        Me.TabPage1.Controls.Add(Me.lblStubExplanationURL)
        Me.TabPage1.Controls.Add(Me.lblEmptyRetrieversListMessage)
        Me.TabPage1.Controls.Add(Me.lblServiceMessage)
        Me.TabPage1.Controls.Add(Me.lblUpgradeDownloadFailed)
        Me.TabPage1.Controls.Add(Me.lblUpgradeOfferTitle)
        Me.TabPage1.Controls.Add(Me.lblUpgradeOffer)
        Me.TabPage1.Controls.Add(Me.lblViewInBrowser)
        Me.TabPage1.Controls.Add(Me.lblEmptyTermMessage)
        Me.TabPage1.Controls.Add(Me.lblRemoveFavorite)
        Me.TabPage1.Controls.Add(Me.lblAddFavorite)
        Me.TabPage1.Controls.Add(Me.lblLessButtonAltText)
        Me.TabPage1.Controls.Add(Me.lblMoreButtonAltText)
        Me.TabPage1.Controls.Add(Me.lblCloseDialogCaption)
        Me.TabPage1.Controls.Add(Me.lblClosePelbenorQuestion)
        Me.TabPage1.Controls.Add(Me.lblNoLanguageSelected)
        Me.TabPage1.Controls.Add(Me.lblSameAs)
        Me.TabPage1.Controls.Add(Me.lblTranslations)
        Me.TabPage1.Controls.Add(Me.lblStub)
        Me.TabPage1.Controls.Add(Me.lblInternetNotFound)
        Me.TabPage1.Controls.Add(Me.lblKeyword)
        Me.TabPage1.Controls.Add(Me.lblNotFound)
        Me.TabPage1.Controls.Add(Me.lblGiveMeMore)
        Me.TabPage1.Controls.Add(Me.lblSounds)
        Me.TabPage1.Controls.Add(Me.lblImages)
        Me.TabPage1.Controls.Add(Me.lblVideo)
        Me.TabPage1.Controls.Add(Me.lblWords)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblLessLink
        '
        resources.ApplyResources(Me.lblLessLink, "lblLessLink")
        Me.lblLessLink.Name = "lblLessLink"
        '
        'lblMoreLink
        '
        resources.ApplyResources(Me.lblMoreLink, "lblMoreLink")
        Me.lblMoreLink.Name = "lblMoreLink"
        '
        'lblDidYouMean
        '
        resources.ApplyResources(Me.lblDidYouMean, "lblDidYouMean")
        Me.lblDidYouMean.Name = "lblDidYouMean"
        '
        'lblExplanationTip
        '
        resources.ApplyResources(Me.lblExplanationTip, "lblExplanationTip")
        Me.lblExplanationTip.Name = "lblExplanationTip"
        '
        'lblViewFullArticle
        '
        resources.ApplyResources(Me.lblViewFullArticle, "lblViewFullArticle")
        Me.lblViewFullArticle.Name = "lblViewFullArticle"
        '
        'lblTableSeeInBrowser
        '
        resources.ApplyResources(Me.lblTableSeeInBrowser, "lblTableSeeInBrowser")
        Me.lblTableSeeInBrowser.Name = "lblTableSeeInBrowser"
        '
        'lblHotkeyShift
        '
        resources.ApplyResources(Me.lblHotkeyShift, "lblHotkeyShift")
        Me.lblHotkeyShift.Name = "lblHotkeyShift"
        '
        'lblHotkeyControl
        '
        resources.ApplyResources(Me.lblHotkeyControl, "lblHotkeyControl")
        Me.lblHotkeyControl.Name = "lblHotkeyControl"
        '
        'lblHotkeyAlt
        '
        resources.ApplyResources(Me.lblHotkeyAlt, "lblHotkeyAlt")
        Me.lblHotkeyAlt.Name = "lblHotkeyAlt"
        '
        'lblStubExplanationURL
        '
        resources.ApplyResources(Me.lblStubExplanationURL, "lblStubExplanationURL")
        Me.lblStubExplanationURL.Name = "lblStubExplanationURL"
        '
        'lblEmptyRetrieversListMessage
        '
        resources.ApplyResources(Me.lblEmptyRetrieversListMessage, "lblEmptyRetrieversListMessage")
        Me.lblEmptyRetrieversListMessage.Name = "lblEmptyRetrieversListMessage"
        '
        'lblServiceMessage
        '
        resources.ApplyResources(Me.lblServiceMessage, "lblServiceMessage")
        Me.lblServiceMessage.Name = "lblServiceMessage"
        '
        'lblUpgradeDownloadFailed
        '
        resources.ApplyResources(Me.lblUpgradeDownloadFailed, "lblUpgradeDownloadFailed")
        Me.lblUpgradeDownloadFailed.Name = "lblUpgradeDownloadFailed"
        '
        'lblUpgradeOfferTitle
        '
        resources.ApplyResources(Me.lblUpgradeOfferTitle, "lblUpgradeOfferTitle")
        Me.lblUpgradeOfferTitle.Name = "lblUpgradeOfferTitle"
        '
        'lblUpgradeOffer
        '
        resources.ApplyResources(Me.lblUpgradeOffer, "lblUpgradeOffer")
        Me.lblUpgradeOffer.Name = "lblUpgradeOffer"
        '
        'lblViewInBrowser
        '
        resources.ApplyResources(Me.lblViewInBrowser, "lblViewInBrowser")
        Me.lblViewInBrowser.Name = "lblViewInBrowser"
        '
        'lblEmptyTermMessage
        '
        resources.ApplyResources(Me.lblEmptyTermMessage, "lblEmptyTermMessage")
        Me.lblEmptyTermMessage.Name = "lblEmptyTermMessage"
        '
        'lblRemoveFavorite
        '
        resources.ApplyResources(Me.lblRemoveFavorite, "lblRemoveFavorite")
        Me.lblRemoveFavorite.Name = "lblRemoveFavorite"
        '
        'lblAddFavorite
        '
        resources.ApplyResources(Me.lblAddFavorite, "lblAddFavorite")
        Me.lblAddFavorite.Name = "lblAddFavorite"
        '
        'lblLessButtonAltText
        '
        resources.ApplyResources(Me.lblLessButtonAltText, "lblLessButtonAltText")
        Me.lblLessButtonAltText.Name = "lblLessButtonAltText"
        '
        'lblMoreButtonAltText
        '
        resources.ApplyResources(Me.lblMoreButtonAltText, "lblMoreButtonAltText")
        Me.lblMoreButtonAltText.Name = "lblMoreButtonAltText"
        '
        'lblCloseDialogCaption
        '
        resources.ApplyResources(Me.lblCloseDialogCaption, "lblCloseDialogCaption")
        Me.lblCloseDialogCaption.Name = "lblCloseDialogCaption"
        '
        'lblClosePelbenorQuestion
        '
        resources.ApplyResources(Me.lblClosePelbenorQuestion, "lblClosePelbenorQuestion")
        Me.lblClosePelbenorQuestion.Name = "lblClosePelbenorQuestion"
        '
        'lblNoLanguageSelected
        '
        resources.ApplyResources(Me.lblNoLanguageSelected, "lblNoLanguageSelected")
        Me.lblNoLanguageSelected.Name = "lblNoLanguageSelected"
        '
        'lblSameAs
        '
        resources.ApplyResources(Me.lblSameAs, "lblSameAs")
        Me.lblSameAs.Name = "lblSameAs"
        '
        'lblTranslations
        '
        resources.ApplyResources(Me.lblTranslations, "lblTranslations")
        Me.lblTranslations.Name = "lblTranslations"
        '
        'lblStub
        '
        resources.ApplyResources(Me.lblStub, "lblStub")
        Me.lblStub.Name = "lblStub"
        '
        'lblInternetNotFound
        '
        resources.ApplyResources(Me.lblInternetNotFound, "lblInternetNotFound")
        Me.lblInternetNotFound.Name = "lblInternetNotFound"
        '
        'lblKeyword
        '
        resources.ApplyResources(Me.lblKeyword, "lblKeyword")
        Me.lblKeyword.Name = "lblKeyword"
        '
        'lblNotFound
        '
        resources.ApplyResources(Me.lblNotFound, "lblNotFound")
        Me.lblNotFound.Name = "lblNotFound"
        '
        'lblGiveMeMore
        '
        resources.ApplyResources(Me.lblGiveMeMore, "lblGiveMeMore")
        Me.lblGiveMeMore.Name = "lblGiveMeMore"
        '
        'lblSounds
        '
        resources.ApplyResources(Me.lblSounds, "lblSounds")
        Me.lblSounds.Name = "lblSounds"
        '
        'lblImages
        '
        resources.ApplyResources(Me.lblImages, "lblImages")
        Me.lblImages.Name = "lblImages"
        '
        'lblVideo
        '
        resources.ApplyResources(Me.lblVideo, "lblVideo")
        Me.lblVideo.Name = "lblVideo"
        '
        'lblWords
        '
        resources.ApplyResources(Me.lblWords, "lblWords")
        Me.lblWords.Name = "lblWords"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lblRhymes)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lblRhymes
        '
        resources.ApplyResources(Me.lblRhymes, "lblRhymes")
        Me.lblRhymes.Name = "lblRhymes"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'lblCopyImage
        '
        resources.ApplyResources(Me.lblCopyImage, "lblCopyImage")
        Me.lblCopyImage.Name = "lblCopyImage"
        '
        'ResourcesForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ResourcesForm"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents lblInternetNotFound As System.Windows.Forms.Label
    Friend WithEvents lblKeyword As System.Windows.Forms.Label
    Friend WithEvents lblNotFound As System.Windows.Forms.Label
    Friend WithEvents lblGiveMeMore As System.Windows.Forms.Label
    Friend WithEvents lblSounds As System.Windows.Forms.Label
    Friend WithEvents lblImages As System.Windows.Forms.Label
    Friend WithEvents lblVideo As System.Windows.Forms.Label
    Friend WithEvents lblWords As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lblStub As System.Windows.Forms.Label
    Friend WithEvents lblTranslations As System.Windows.Forms.Label
    Friend WithEvents lblSameAs As System.Windows.Forms.Label
    Friend WithEvents lblNoLanguageSelected As System.Windows.Forms.Label
    Friend WithEvents lblRhymes As System.Windows.Forms.Label
    Friend WithEvents lblClosePelbenorQuestion As System.Windows.Forms.Label
    Friend WithEvents lblCloseDialogCaption As System.Windows.Forms.Label
    Friend WithEvents lblLessButtonAltText As System.Windows.Forms.Label
    Friend WithEvents lblMoreButtonAltText As System.Windows.Forms.Label
    Friend WithEvents lblAddFavorite As System.Windows.Forms.Label
    Friend WithEvents lblRemoveFavorite As System.Windows.Forms.Label
    Friend WithEvents lblEmptyTermMessage As System.Windows.Forms.Label
    Friend WithEvents lblViewInBrowser As System.Windows.Forms.Label
    Friend WithEvents lblUpgradeOffer As System.Windows.Forms.Label
    Friend WithEvents lblUpgradeOfferTitle As System.Windows.Forms.Label
    Friend WithEvents lblUpgradeDownloadFailed As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblServiceMessage As System.Windows.Forms.Label
    Friend WithEvents lblEmptyRetrieversListMessage As System.Windows.Forms.Label
    Friend WithEvents lblStubExplanationURL As System.Windows.Forms.Label
    Friend WithEvents lblHotkeyShift As System.Windows.Forms.Label
    Friend WithEvents lblHotkeyControl As System.Windows.Forms.Label
    Friend WithEvents lblHotkeyAlt As System.Windows.Forms.Label
    Friend WithEvents lblTableSeeInBrowser As System.Windows.Forms.Label
    Friend WithEvents lblViewFullArticle As System.Windows.Forms.Label
    Friend WithEvents lblExplanationTip As System.Windows.Forms.Label
    Friend WithEvents lblDidYouMean As System.Windows.Forms.Label
    Friend WithEvents lblMoreLink As System.Windows.Forms.Label
    Friend WithEvents lblLessLink As System.Windows.Forms.Label
    Friend WithEvents lblCopyImage As System.Windows.Forms.Label
End Class
