<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PelbenorForm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PelbenorForm))
        Me.tbTerm = New System.Windows.Forms.TextBox
        Me.lblExplanation = New System.Windows.Forms.Label
        Me.tabImages = New System.Windows.Forms.ImageList(Me.components)
        Me.WaitPicture = New System.Windows.Forms.PictureBox
        Me.btnBack = New System.Windows.Forms.Button
        Me.imglstButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.btnForward = New System.Windows.Forms.Button
        Me.SmallWaitPicture = New System.Windows.Forms.PictureBox
        Me.ToolTipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.pbFacebook = New System.Windows.Forms.PictureBox
        Me.pbTwitter = New System.Windows.Forms.PictureBox
        Me.pbLookItUpBabyLogo = New System.Windows.Forms.PictureBox
        Me.pbMenuButton = New System.Windows.Forms.PictureBox
        Me.pbCloseButton = New System.Windows.Forms.PictureBox
        Me.pbSizeGrip = New System.Windows.Forms.PictureBox
        Me.pbLogoBackground = New System.Windows.Forms.PictureBox
        Me.pbMoveTabLeftBtn = New System.Windows.Forms.PictureBox
        Me.pbMoveTabRightBtn = New System.Windows.Forms.PictureBox
        Me.pbMinimizeButton = New System.Windows.Forms.PictureBox
        Me.pbMaximizeButton = New System.Windows.Forms.PictureBox
        Me.pbRestoreButton = New System.Windows.Forms.PictureBox
        Me.pbCaptureProgress = New System.Windows.Forms.PictureBox
        Me.pbTopButtonSeparators = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.pbSearchBtn = New System.Windows.Forms.PictureBox
        Me.lblTabWords = New System.Windows.Forms.Label
        Me.lmgListTabBackgrounds = New System.Windows.Forms.ImageList(Me.components)
        Me.Browser = New System.Windows.Forms.WebBrowser
        Me.lblTabVideo = New System.Windows.Forms.Label
        Me.lblTabPictures = New System.Windows.Forms.Label
        Me.lblTabSounds = New System.Windows.Forms.Label
        Me.pbTabSeparator1 = New System.Windows.Forms.PictureBox
        Me.pbTabSeparator2 = New System.Windows.Forms.PictureBox
        Me.pbTabSeparator3 = New System.Windows.Forms.PictureBox
        Me.pbFbTwtSeparator = New System.Windows.Forms.PictureBox
        Me.pbTopBrowserShade = New System.Windows.Forms.PictureBox
        Me.ImgListSearchBtn = New System.Windows.Forms.ImageList(Me.components)
        Me.imgListSNButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.imgListTopButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.pbProLogo = New System.Windows.Forms.PictureBox
        CType(Me.WaitPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallWaitPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbFacebook, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbTwitter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbLookItUpBabyLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbMenuButton, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbCloseButton, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbSizeGrip, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbLogoBackground, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbMoveTabLeftBtn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbMoveTabRightBtn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbMinimizeButton, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbMaximizeButton, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbRestoreButton, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbCaptureProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbTopButtonSeparators, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbSearchBtn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbTabSeparator1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbTabSeparator2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbTabSeparator3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbFbTwtSeparator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbTopBrowserShade, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbProLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbTerm
        '
        resources.ApplyResources(Me.tbTerm, "tbTerm")
        Me.tbTerm.Name = "tbTerm"
        '
        'lblExplanation
        '
        resources.ApplyResources(Me.lblExplanation, "lblExplanation")
        Me.lblExplanation.BackColor = System.Drawing.Color.FromArgb(CType(CType(38, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lblExplanation.ForeColor = System.Drawing.Color.Silver
        Me.lblExplanation.Name = "lblExplanation"
        '
        'tabImages
        '
        Me.tabImages.ImageStream = CType(resources.GetObject("tabImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.tabImages.TransparentColor = System.Drawing.Color.Transparent
        Me.tabImages.Images.SetKeyName(0, "icon-sound-off.png")
        Me.tabImages.Images.SetKeyName(1, "icon-words-off.png")
        Me.tabImages.Images.SetKeyName(2, "icon-video-off.png")
        Me.tabImages.Images.SetKeyName(3, "icon-pictures-off.png")
        Me.tabImages.Images.SetKeyName(4, "icon-sound-off.png")
        Me.tabImages.Images.SetKeyName(5, "icon-words-on.png")
        Me.tabImages.Images.SetKeyName(6, "icon-video-on.png")
        Me.tabImages.Images.SetKeyName(7, "icon-pictures-on.png")
        Me.tabImages.Images.SetKeyName(8, "icon-sound-on.png")
        '
        'WaitPicture
        '
        Me.WaitPicture.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.WaitPicture, "WaitPicture")
        Me.WaitPicture.InitialImage = Nothing
        Me.WaitPicture.Name = "WaitPicture"
        Me.WaitPicture.TabStop = False
        '
        'btnBack
        '
        resources.ApplyResources(Me.btnBack, "btnBack")
        Me.btnBack.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnBack.FlatAppearance.BorderSize = 0
        Me.btnBack.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.btnBack.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnBack.ForeColor = System.Drawing.Color.LightGreen
        Me.btnBack.ImageList = Me.imglstButtons
        Me.btnBack.Name = "btnBack"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'imglstButtons
        '
        Me.imglstButtons.ImageStream = CType(resources.GetObject("imglstButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglstButtons.TransparentColor = System.Drawing.Color.Transparent
        Me.imglstButtons.Images.SetKeyName(0, "left_button")
        Me.imglstButtons.Images.SetKeyName(1, "left_button_pressed")
        Me.imglstButtons.Images.SetKeyName(2, "right_button")
        Me.imglstButtons.Images.SetKeyName(3, "right_button_pressed")
        Me.imglstButtons.Images.SetKeyName(4, "search_button")
        Me.imglstButtons.Images.SetKeyName(5, "search_button_pressed")
        '
        'btnForward
        '
        resources.ApplyResources(Me.btnForward, "btnForward")
        Me.btnForward.FlatAppearance.BorderSize = 0
        Me.btnForward.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.btnForward.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnForward.ForeColor = System.Drawing.Color.LightGreen
        Me.btnForward.ImageList = Me.imglstButtons
        Me.btnForward.Name = "btnForward"
        Me.btnForward.UseVisualStyleBackColor = False
        '
        'SmallWaitPicture
        '
        resources.ApplyResources(Me.SmallWaitPicture, "SmallWaitPicture")
        Me.SmallWaitPicture.InitialImage = Nothing
        Me.SmallWaitPicture.Name = "SmallWaitPicture"
        Me.SmallWaitPicture.TabStop = False
        '
        'ToolTipMain
        '
        Me.ToolTipMain.IsBalloon = True
        Me.ToolTipMain.UseAnimation = False
        '
        'pbFacebook
        '
        resources.ApplyResources(Me.pbFacebook, "pbFacebook")
        Me.pbFacebook.Name = "pbFacebook"
        Me.pbFacebook.TabStop = False
        Me.ToolTipMain.SetToolTip(Me.pbFacebook, resources.GetString("pbFacebook.ToolTip"))
        '
        'pbTwitter
        '
        resources.ApplyResources(Me.pbTwitter, "pbTwitter")
        Me.pbTwitter.Name = "pbTwitter"
        Me.pbTwitter.TabStop = False
        Me.ToolTipMain.SetToolTip(Me.pbTwitter, resources.GetString("pbTwitter.ToolTip"))
        '
        'pbLookItUpBabyLogo
        '
        Me.pbLookItUpBabyLogo.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pbLookItUpBabyLogo, "pbLookItUpBabyLogo")
        Me.pbLookItUpBabyLogo.ErrorImage = Nothing
        Me.pbLookItUpBabyLogo.InitialImage = Nothing
        Me.pbLookItUpBabyLogo.Name = "pbLookItUpBabyLogo"
        Me.pbLookItUpBabyLogo.TabStop = False
        '
        'pbMenuButton
        '
        Me.pbMenuButton.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pbMenuButton, "pbMenuButton")
        Me.pbMenuButton.Name = "pbMenuButton"
        Me.pbMenuButton.TabStop = False
        Me.pbMenuButton.Tag = "1"
        '
        'pbCloseButton
        '
        Me.pbCloseButton.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pbCloseButton, "pbCloseButton")
        Me.pbCloseButton.Name = "pbCloseButton"
        Me.pbCloseButton.TabStop = False
        Me.pbCloseButton.Tag = "9"
        '
        'pbSizeGrip
        '
        Me.pbSizeGrip.BackColor = System.Drawing.Color.Transparent
        Me.pbSizeGrip.Cursor = System.Windows.Forms.Cursors.SizeNWSE
        resources.ApplyResources(Me.pbSizeGrip, "pbSizeGrip")
        Me.pbSizeGrip.InitialImage = Nothing
        Me.pbSizeGrip.Name = "pbSizeGrip"
        Me.pbSizeGrip.TabStop = False
        '
        'pbLogoBackground
        '
        Me.pbLogoBackground.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.pbLogoBackground, "pbLogoBackground")
        Me.pbLogoBackground.ErrorImage = Nothing
        Me.pbLogoBackground.InitialImage = Nothing
        Me.pbLogoBackground.Name = "pbLogoBackground"
        Me.pbLogoBackground.TabStop = False
        '
        'pbMoveTabLeftBtn
        '
        Me.pbMoveTabLeftBtn.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pbMoveTabLeftBtn, "pbMoveTabLeftBtn")
        Me.pbMoveTabLeftBtn.Name = "pbMoveTabLeftBtn"
        Me.pbMoveTabLeftBtn.TabStop = False
        '
        'pbMoveTabRightBtn
        '
        Me.pbMoveTabRightBtn.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pbMoveTabRightBtn, "pbMoveTabRightBtn")
        Me.pbMoveTabRightBtn.Name = "pbMoveTabRightBtn"
        Me.pbMoveTabRightBtn.TabStop = False
        '
        'pbMinimizeButton
        '
        Me.pbMinimizeButton.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pbMinimizeButton, "pbMinimizeButton")
        Me.pbMinimizeButton.Name = "pbMinimizeButton"
        Me.pbMinimizeButton.TabStop = False
        Me.pbMinimizeButton.Tag = "3"
        '
        'pbMaximizeButton
        '
        Me.pbMaximizeButton.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pbMaximizeButton, "pbMaximizeButton")
        Me.pbMaximizeButton.Name = "pbMaximizeButton"
        Me.pbMaximizeButton.TabStop = False
        Me.pbMaximizeButton.Tag = "5"
        '
        'pbRestoreButton
        '
        Me.pbRestoreButton.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pbRestoreButton, "pbRestoreButton")
        Me.pbRestoreButton.Name = "pbRestoreButton"
        Me.pbRestoreButton.TabStop = False
        Me.pbRestoreButton.Tag = "7"
        '
        'pbCaptureProgress
        '
        Me.pbCaptureProgress.ErrorImage = Nothing
        resources.ApplyResources(Me.pbCaptureProgress, "pbCaptureProgress")
        Me.pbCaptureProgress.InitialImage = Nothing
        Me.pbCaptureProgress.Name = "pbCaptureProgress"
        Me.pbCaptureProgress.TabStop = False
        '
        'pbTopButtonSeparators
        '
        Me.pbTopButtonSeparators.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pbTopButtonSeparators, "pbTopButtonSeparators")
        Me.pbTopButtonSeparators.Name = "pbTopButtonSeparators"
        Me.pbTopButtonSeparators.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(38, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(55, Byte), Integer))
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        '
        'pbSearchBtn
        '
        resources.ApplyResources(Me.pbSearchBtn, "pbSearchBtn")
        Me.pbSearchBtn.Name = "pbSearchBtn"
        Me.pbSearchBtn.TabStop = False
        '
        'lblTabWords
        '
        resources.ApplyResources(Me.lblTabWords, "lblTabWords")
        Me.lblTabWords.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.lblTabWords.ImageList = Me.lmgListTabBackgrounds
        Me.lblTabWords.Name = "lblTabWords"
        Me.lblTabWords.Tag = "1"
        '
        'lmgListTabBackgrounds
        '
        Me.lmgListTabBackgrounds.ImageStream = CType(resources.GetObject("lmgListTabBackgrounds.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.lmgListTabBackgrounds.TransparentColor = System.Drawing.Color.Transparent
        Me.lmgListTabBackgrounds.Images.SetKeyName(0, "inactive")
        Me.lmgListTabBackgrounds.Images.SetKeyName(1, "active")
        '
        'Browser
        '
        Me.Browser.AllowWebBrowserDrop = False
        Me.Browser.IsWebBrowserContextMenuEnabled = False
        resources.ApplyResources(Me.Browser, "Browser")
        Me.Browser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.Browser.Name = "Browser"
        Me.Browser.ScriptErrorsSuppressed = True
        Me.Browser.Url = New System.Uri("", System.UriKind.Relative)
        Me.Browser.WebBrowserShortcutsEnabled = False
        '
        'lblTabVideo
        '
        resources.ApplyResources(Me.lblTabVideo, "lblTabVideo")
        Me.lblTabVideo.ForeColor = System.Drawing.Color.White
        Me.lblTabVideo.ImageList = Me.lmgListTabBackgrounds
        Me.lblTabVideo.Name = "lblTabVideo"
        Me.lblTabVideo.Tag = "2"
        '
        'lblTabPictures
        '
        resources.ApplyResources(Me.lblTabPictures, "lblTabPictures")
        Me.lblTabPictures.ForeColor = System.Drawing.Color.DarkRed
        Me.lblTabPictures.ImageList = Me.lmgListTabBackgrounds
        Me.lblTabPictures.Name = "lblTabPictures"
        Me.lblTabPictures.Tag = "3"
        '
        'lblTabSounds
        '
        resources.ApplyResources(Me.lblTabSounds, "lblTabSounds")
        Me.lblTabSounds.ForeColor = System.Drawing.Color.White
        Me.lblTabSounds.ImageList = Me.lmgListTabBackgrounds
        Me.lblTabSounds.Name = "lblTabSounds"
        Me.lblTabSounds.Tag = "4"
        '
        'pbTabSeparator1
        '
        resources.ApplyResources(Me.pbTabSeparator1, "pbTabSeparator1")
        Me.pbTabSeparator1.Name = "pbTabSeparator1"
        Me.pbTabSeparator1.TabStop = False
        '
        'pbTabSeparator2
        '
        resources.ApplyResources(Me.pbTabSeparator2, "pbTabSeparator2")
        Me.pbTabSeparator2.Name = "pbTabSeparator2"
        Me.pbTabSeparator2.TabStop = False
        '
        'pbTabSeparator3
        '
        resources.ApplyResources(Me.pbTabSeparator3, "pbTabSeparator3")
        Me.pbTabSeparator3.Name = "pbTabSeparator3"
        Me.pbTabSeparator3.TabStop = False
        '
        'pbFbTwtSeparator
        '
        resources.ApplyResources(Me.pbFbTwtSeparator, "pbFbTwtSeparator")
        Me.pbFbTwtSeparator.Name = "pbFbTwtSeparator"
        Me.pbFbTwtSeparator.TabStop = False
        '
        'pbTopBrowserShade
        '
        resources.ApplyResources(Me.pbTopBrowserShade, "pbTopBrowserShade")
        Me.pbTopBrowserShade.Name = "pbTopBrowserShade"
        Me.pbTopBrowserShade.TabStop = False
        '
        'ImgListSearchBtn
        '
        Me.ImgListSearchBtn.ImageStream = CType(resources.GetObject("ImgListSearchBtn.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgListSearchBtn.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgListSearchBtn.Images.SetKeyName(0, "search_button")
        Me.ImgListSearchBtn.Images.SetKeyName(1, "search_button_pressed")
        '
        'imgListSNButtons
        '
        Me.imgListSNButtons.ImageStream = CType(resources.GetObject("imgListSNButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListSNButtons.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListSNButtons.Images.SetKeyName(0, "fb")
        Me.imgListSNButtons.Images.SetKeyName(1, "fb_mouseover")
        Me.imgListSNButtons.Images.SetKeyName(2, "twt")
        Me.imgListSNButtons.Images.SetKeyName(3, "twt_mouseover")
        '
        'imgListTopButtons
        '
        Me.imgListTopButtons.ImageStream = CType(resources.GetObject("imgListTopButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListTopButtons.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListTopButtons.Images.SetKeyName(0, "menu_button.png")
        Me.imgListTopButtons.Images.SetKeyName(1, "menu_button_mouseover.png")
        Me.imgListTopButtons.Images.SetKeyName(2, "minimize_button.png")
        Me.imgListTopButtons.Images.SetKeyName(3, "minimize_mouseover.png")
        Me.imgListTopButtons.Images.SetKeyName(4, "maximize_button.png")
        Me.imgListTopButtons.Images.SetKeyName(5, "maximize_button_mouseover.png")
        Me.imgListTopButtons.Images.SetKeyName(6, "Restore_button.png")
        Me.imgListTopButtons.Images.SetKeyName(7, "restore_button_mouseover.png")
        Me.imgListTopButtons.Images.SetKeyName(8, "close_button.png")
        Me.imgListTopButtons.Images.SetKeyName(9, "close_button_mouseover.png")
        '
        'pbProLogo
        '
        Me.pbProLogo.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pbProLogo, "pbProLogo")
        Me.pbProLogo.ErrorImage = Nothing
        Me.pbProLogo.InitialImage = Nothing
        Me.pbProLogo.Name = "pbProLogo"
        Me.pbProLogo.TabStop = False
        '
        'PelbenorForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.ControlBox = False
        Me.Controls.Add(Me.pbProLogo)
        Me.Controls.Add(Me.lblExplanation)
        Me.Controls.Add(Me.pbTopBrowserShade)
        Me.Controls.Add(Me.pbFbTwtSeparator)
        Me.Controls.Add(Me.pbTabSeparator3)
        Me.Controls.Add(Me.pbTabSeparator2)
        Me.Controls.Add(Me.pbTabSeparator1)
        Me.Controls.Add(Me.lblTabSounds)
        Me.Controls.Add(Me.lblTabPictures)
        Me.Controls.Add(Me.lblTabVideo)
        Me.Controls.Add(Me.lblTabWords)
        Me.Controls.Add(Me.pbSearchBtn)
        Me.Controls.Add(Me.tbTerm)
        Me.Controls.Add(Me.pbSizeGrip)
        Me.Controls.Add(Me.pbFacebook)
        Me.Controls.Add(Me.pbTwitter)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.pbMaximizeButton)
        Me.Controls.Add(Me.pbRestoreButton)
        Me.Controls.Add(Me.pbMinimizeButton)
        Me.Controls.Add(Me.pbTopButtonSeparators)
        Me.Controls.Add(Me.pbCaptureProgress)
        Me.Controls.Add(Me.pbMoveTabLeftBtn)
        Me.Controls.Add(Me.pbCloseButton)
        Me.Controls.Add(Me.WaitPicture)
        Me.Controls.Add(Me.pbLookItUpBabyLogo)
        Me.Controls.Add(Me.pbMoveTabRightBtn)
        Me.Controls.Add(Me.pbMenuButton)
        Me.Controls.Add(Me.SmallWaitPicture)
        Me.Controls.Add(Me.btnForward)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.Browser)
        Me.Controls.Add(Me.pbLogoBackground)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "PelbenorForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        CType(Me.WaitPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallWaitPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbFacebook, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbTwitter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbLookItUpBabyLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbMenuButton, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbCloseButton, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbSizeGrip, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbLogoBackground, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbMoveTabLeftBtn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbMoveTabRightBtn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbMinimizeButton, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbMaximizeButton, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbRestoreButton, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbCaptureProgress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbTopButtonSeparators, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbSearchBtn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbTabSeparator1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbTabSeparator2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbTabSeparator3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbFbTwtSeparator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbTopBrowserShade, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbProLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbTerm As System.Windows.Forms.TextBox
    Friend WithEvents WaitPicture As System.Windows.Forms.PictureBox
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnForward As System.Windows.Forms.Button
    Friend WithEvents SmallWaitPicture As System.Windows.Forms.PictureBox
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents tabImages As System.Windows.Forms.ImageList
    Friend WithEvents ToolTipMain As System.Windows.Forms.ToolTip
    Friend WithEvents pbLookItUpBabyLogo As System.Windows.Forms.PictureBox
    Friend WithEvents pbMenuButton As System.Windows.Forms.PictureBox
    Friend WithEvents pbCloseButton As System.Windows.Forms.PictureBox
    Friend WithEvents pbSizeGrip As System.Windows.Forms.PictureBox
    Friend WithEvents pbLogoBackground As System.Windows.Forms.PictureBox
    Friend WithEvents pbMoveTabLeftBtn As System.Windows.Forms.PictureBox
    Friend WithEvents pbMoveTabRightBtn As System.Windows.Forms.PictureBox
    Friend WithEvents pbMinimizeButton As System.Windows.Forms.PictureBox
    Friend WithEvents pbMaximizeButton As System.Windows.Forms.PictureBox
    Friend WithEvents pbRestoreButton As System.Windows.Forms.PictureBox
    Friend WithEvents pbFacebook As System.Windows.Forms.PictureBox
    Friend WithEvents pbTwitter As System.Windows.Forms.PictureBox
    Friend WithEvents pbCaptureProgress As System.Windows.Forms.PictureBox
    Friend WithEvents pbTopButtonSeparators As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents imglstButtons As System.Windows.Forms.ImageList
    Friend WithEvents ImgListSearchBtn As System.Windows.Forms.ImageList
    Friend WithEvents pbSearchBtn As System.Windows.Forms.PictureBox
    Friend WithEvents lblTabWords As System.Windows.Forms.Label
    Friend WithEvents lmgListTabBackgrounds As System.Windows.Forms.ImageList
    Friend WithEvents Browser As System.Windows.Forms.WebBrowser
    Friend WithEvents lblTabVideo As System.Windows.Forms.Label
    Friend WithEvents lblTabPictures As System.Windows.Forms.Label
    Friend WithEvents lblTabSounds As System.Windows.Forms.Label
    Friend WithEvents pbTabSeparator1 As System.Windows.Forms.PictureBox
    Friend WithEvents pbTabSeparator2 As System.Windows.Forms.PictureBox
    Friend WithEvents pbTabSeparator3 As System.Windows.Forms.PictureBox
    Friend WithEvents pbFbTwtSeparator As System.Windows.Forms.PictureBox
    Friend WithEvents imgListSNButtons As System.Windows.Forms.ImageList
    Friend WithEvents imgListTopButtons As System.Windows.Forms.ImageList
    Friend WithEvents pbTopBrowserShade As System.Windows.Forms.PictureBox
    Friend WithEvents pbProLogo As System.Windows.Forms.PictureBox
End Class
