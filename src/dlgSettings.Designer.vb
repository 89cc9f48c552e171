<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSettings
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSettings))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnRemoveLanguage = New System.Windows.Forms.Button()
        Me.btnAddLanguage = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbSelectedLanguages = New System.Windows.Forms.ListBox()
        Me.lbAllLanguages = New System.Windows.Forms.ListBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnRemoveSource = New System.Windows.Forms.Button()
        Me.btnAddSource = New System.Windows.Forms.Button()
        Me.lbSelectedSources = New System.Windows.Forms.ListBox()
        Me.lbAvailableSources = New System.Windows.Forms.ListBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.cbUseCoolirisWallPictures = New System.Windows.Forms.CheckBox()
        Me.cbUseCoolirisWallVideo = New System.Windows.Forms.CheckBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.cbHotKey = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbShowUnsupportedProgramWarning = New System.Windows.Forms.CheckBox()
        Me.cbGUILanguage = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbStartWithWindows = New System.Windows.Forms.CheckBox()
        Me.cbExpandFirstDefinition = New System.Windows.Forms.CheckBox()
        Me.cbShowWikiStubs = New System.Windows.Forms.CheckBox()
        Me.cbShowSplashScreen = New System.Windows.Forms.CheckBox()
        Me.tpConnection = New System.Windows.Forms.TabPage()
        Me.gbProxyDetails = New System.Windows.Forms.GroupBox()
        Me.cbProxyRequiresPassword = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.tbProxyPassword = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.tbProxyUserName = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.tbProxyAddress = New System.Windows.Forms.TextBox()
        Me.tbProxyPort = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cbUseProxy = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.tpConnection.SuspendLayout()
        Me.gbProxyDetails.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AccessibleDescription = Nothing
        Me.TableLayoutPanel1.AccessibleName = Nothing
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.BackgroundImage = Nothing
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Font = Nothing
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.ToolTip1.SetToolTip(Me.TableLayoutPanel1, resources.GetString("TableLayoutPanel1.ToolTip"))
        '
        'OK_Button
        '
        Me.OK_Button.AccessibleDescription = Nothing
        Me.OK_Button.AccessibleName = Nothing
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.BackgroundImage = Nothing
        Me.OK_Button.Font = Nothing
        Me.OK_Button.Name = "OK_Button"
        Me.ToolTip1.SetToolTip(Me.OK_Button, resources.GetString("OK_Button.ToolTip"))
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AccessibleDescription = Nothing
        Me.Cancel_Button.AccessibleName = Nothing
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.BackgroundImage = Nothing
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Font = Nothing
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.ToolTip1.SetToolTip(Me.Cancel_Button, resources.GetString("Cancel_Button.ToolTip"))
        '
        'TabControl1
        '
        Me.TabControl1.AccessibleDescription = Nothing
        Me.TabControl1.AccessibleName = Nothing
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.BackgroundImage = Nothing
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.tpConnection)
        Me.TabControl1.Font = Nothing
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.ToolTip1.SetToolTip(Me.TabControl1, resources.GetString("TabControl1.ToolTip"))
        '
        'TabPage1
        '
        Me.TabPage1.AccessibleDescription = Nothing
        Me.TabPage1.AccessibleName = Nothing
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.BackgroundImage = Nothing
        Me.TabPage1.Controls.Add(Me.btnRemoveLanguage)
        Me.TabPage1.Controls.Add(Me.btnAddLanguage)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.lbSelectedLanguages)
        Me.TabPage1.Controls.Add(Me.lbAllLanguages)
        Me.TabPage1.Font = Nothing
        Me.TabPage1.Name = "TabPage1"
        Me.ToolTip1.SetToolTip(Me.TabPage1, resources.GetString("TabPage1.ToolTip"))
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnRemoveLanguage
        '
        Me.btnRemoveLanguage.AccessibleDescription = Nothing
        Me.btnRemoveLanguage.AccessibleName = Nothing
        resources.ApplyResources(Me.btnRemoveLanguage, "btnRemoveLanguage")
        Me.btnRemoveLanguage.BackgroundImage = Nothing
        Me.btnRemoveLanguage.Font = Nothing
        Me.btnRemoveLanguage.Name = "btnRemoveLanguage"
        Me.ToolTip1.SetToolTip(Me.btnRemoveLanguage, resources.GetString("btnRemoveLanguage.ToolTip"))
        Me.btnRemoveLanguage.UseVisualStyleBackColor = True
        '
        'btnAddLanguage
        '
        Me.btnAddLanguage.AccessibleDescription = Nothing
        Me.btnAddLanguage.AccessibleName = Nothing
        resources.ApplyResources(Me.btnAddLanguage, "btnAddLanguage")
        Me.btnAddLanguage.BackgroundImage = Nothing
        Me.btnAddLanguage.Font = Nothing
        Me.btnAddLanguage.Name = "btnAddLanguage"
        Me.ToolTip1.SetToolTip(Me.btnAddLanguage, resources.GetString("btnAddLanguage.ToolTip"))
        Me.btnAddLanguage.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = Nothing
        Me.Label4.AccessibleName = Nothing
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        Me.ToolTip1.SetToolTip(Me.Label4, resources.GetString("Label4.ToolTip"))
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
        Me.ToolTip1.SetToolTip(Me.Label3, resources.GetString("Label3.ToolTip"))
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        Me.ToolTip1.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'lbSelectedLanguages
        '
        Me.lbSelectedLanguages.AccessibleDescription = Nothing
        Me.lbSelectedLanguages.AccessibleName = Nothing
        resources.ApplyResources(Me.lbSelectedLanguages, "lbSelectedLanguages")
        Me.lbSelectedLanguages.BackgroundImage = Nothing
        Me.lbSelectedLanguages.Font = Nothing
        Me.lbSelectedLanguages.FormattingEnabled = True
        Me.lbSelectedLanguages.Name = "lbSelectedLanguages"
        Me.ToolTip1.SetToolTip(Me.lbSelectedLanguages, resources.GetString("lbSelectedLanguages.ToolTip"))
        '
        'lbAllLanguages
        '
        Me.lbAllLanguages.AccessibleDescription = Nothing
        Me.lbAllLanguages.AccessibleName = Nothing
        resources.ApplyResources(Me.lbAllLanguages, "lbAllLanguages")
        Me.lbAllLanguages.BackgroundImage = Nothing
        Me.lbAllLanguages.Font = Nothing
        Me.lbAllLanguages.FormattingEnabled = True
        Me.lbAllLanguages.Name = "lbAllLanguages"
        Me.ToolTip1.SetToolTip(Me.lbAllLanguages, resources.GetString("lbAllLanguages.ToolTip"))
        '
        'TabPage3
        '
        Me.TabPage3.AccessibleDescription = Nothing
        Me.TabPage3.AccessibleName = Nothing
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.BackgroundImage = Nothing
        Me.TabPage3.Controls.Add(Me.Label5)
        Me.TabPage3.Controls.Add(Me.Label1)
        Me.TabPage3.Controls.Add(Me.btnRemoveSource)
        Me.TabPage3.Controls.Add(Me.btnAddSource)
        Me.TabPage3.Controls.Add(Me.lbSelectedSources)
        Me.TabPage3.Controls.Add(Me.lbAvailableSources)
        Me.TabPage3.Font = Nothing
        Me.TabPage3.Name = "TabPage3"
        Me.ToolTip1.SetToolTip(Me.TabPage3, resources.GetString("TabPage3.ToolTip"))
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = Nothing
        Me.Label5.AccessibleName = Nothing
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Font = Nothing
        Me.Label5.Name = "Label5"
        Me.ToolTip1.SetToolTip(Me.Label5, resources.GetString("Label5.ToolTip"))
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'btnRemoveSource
        '
        Me.btnRemoveSource.AccessibleDescription = Nothing
        Me.btnRemoveSource.AccessibleName = Nothing
        resources.ApplyResources(Me.btnRemoveSource, "btnRemoveSource")
        Me.btnRemoveSource.BackgroundImage = Nothing
        Me.btnRemoveSource.Font = Nothing
        Me.btnRemoveSource.Name = "btnRemoveSource"
        Me.ToolTip1.SetToolTip(Me.btnRemoveSource, resources.GetString("btnRemoveSource.ToolTip"))
        Me.btnRemoveSource.UseVisualStyleBackColor = True
        '
        'btnAddSource
        '
        Me.btnAddSource.AccessibleDescription = Nothing
        Me.btnAddSource.AccessibleName = Nothing
        resources.ApplyResources(Me.btnAddSource, "btnAddSource")
        Me.btnAddSource.BackgroundImage = Nothing
        Me.btnAddSource.Font = Nothing
        Me.btnAddSource.Name = "btnAddSource"
        Me.ToolTip1.SetToolTip(Me.btnAddSource, resources.GetString("btnAddSource.ToolTip"))
        Me.btnAddSource.UseVisualStyleBackColor = True
        '
        'lbSelectedSources
        '
        Me.lbSelectedSources.AccessibleDescription = Nothing
        Me.lbSelectedSources.AccessibleName = Nothing
        resources.ApplyResources(Me.lbSelectedSources, "lbSelectedSources")
        Me.lbSelectedSources.BackgroundImage = Nothing
        Me.lbSelectedSources.Font = Nothing
        Me.lbSelectedSources.FormattingEnabled = True
        Me.lbSelectedSources.Name = "lbSelectedSources"
        Me.ToolTip1.SetToolTip(Me.lbSelectedSources, resources.GetString("lbSelectedSources.ToolTip"))
        '
        'lbAvailableSources
        '
        Me.lbAvailableSources.AccessibleDescription = Nothing
        Me.lbAvailableSources.AccessibleName = Nothing
        resources.ApplyResources(Me.lbAvailableSources, "lbAvailableSources")
        Me.lbAvailableSources.BackgroundImage = Nothing
        Me.lbAvailableSources.Font = Nothing
        Me.lbAvailableSources.FormattingEnabled = True
        Me.lbAvailableSources.Name = "lbAvailableSources"
        Me.ToolTip1.SetToolTip(Me.lbAvailableSources, resources.GetString("lbAvailableSources.ToolTip"))
        '
        'TabPage2
        '
        Me.TabPage2.AccessibleDescription = Nothing
        Me.TabPage2.AccessibleName = Nothing
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.BackgroundImage = Nothing
        Me.TabPage2.Controls.Add(Me.cbUseCoolirisWallPictures)
        Me.TabPage2.Controls.Add(Me.cbUseCoolirisWallVideo)
        Me.TabPage2.Controls.Add(Me.LinkLabel1)
        Me.TabPage2.Controls.Add(Me.cbHotKey)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.cbShowUnsupportedProgramWarning)
        Me.TabPage2.Controls.Add(Me.cbGUILanguage)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.cbStartWithWindows)
        Me.TabPage2.Controls.Add(Me.cbExpandFirstDefinition)
        Me.TabPage2.Controls.Add(Me.cbShowWikiStubs)
        Me.TabPage2.Controls.Add(Me.cbShowSplashScreen)
        Me.TabPage2.Font = Nothing
        Me.TabPage2.Name = "TabPage2"
        Me.ToolTip1.SetToolTip(Me.TabPage2, resources.GetString("TabPage2.ToolTip"))
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'cbUseCoolirisWallPictures
        '
        Me.cbUseCoolirisWallPictures.AccessibleDescription = Nothing
        Me.cbUseCoolirisWallPictures.AccessibleName = Nothing
        resources.ApplyResources(Me.cbUseCoolirisWallPictures, "cbUseCoolirisWallPictures")
        Me.cbUseCoolirisWallPictures.BackgroundImage = Nothing
        Me.cbUseCoolirisWallPictures.Font = Nothing
        Me.cbUseCoolirisWallPictures.Name = "cbUseCoolirisWallPictures"
        Me.ToolTip1.SetToolTip(Me.cbUseCoolirisWallPictures, resources.GetString("cbUseCoolirisWallPictures.ToolTip"))
        Me.cbUseCoolirisWallPictures.UseVisualStyleBackColor = True
        '
        'cbUseCoolirisWallVideo
        '
        Me.cbUseCoolirisWallVideo.AccessibleDescription = Nothing
        Me.cbUseCoolirisWallVideo.AccessibleName = Nothing
        resources.ApplyResources(Me.cbUseCoolirisWallVideo, "cbUseCoolirisWallVideo")
        Me.cbUseCoolirisWallVideo.BackgroundImage = Nothing
        Me.cbUseCoolirisWallVideo.Font = Nothing
        Me.cbUseCoolirisWallVideo.Name = "cbUseCoolirisWallVideo"
        Me.ToolTip1.SetToolTip(Me.cbUseCoolirisWallVideo, resources.GetString("cbUseCoolirisWallVideo.ToolTip"))
        Me.cbUseCoolirisWallVideo.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AccessibleDescription = Nothing
        Me.LinkLabel1.AccessibleName = Nothing
        resources.ApplyResources(Me.LinkLabel1, "LinkLabel1")
        Me.LinkLabel1.Font = Nothing
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabStop = True
        Me.ToolTip1.SetToolTip(Me.LinkLabel1, resources.GetString("LinkLabel1.ToolTip"))
        Me.LinkLabel1.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'cbHotKey
        '
        Me.cbHotKey.AccessibleDescription = Nothing
        Me.cbHotKey.AccessibleName = Nothing
        resources.ApplyResources(Me.cbHotKey, "cbHotKey")
        Me.cbHotKey.BackgroundImage = Nothing
        Me.cbHotKey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHotKey.Font = Nothing
        Me.cbHotKey.FormattingEnabled = True
        Me.cbHotKey.Items.AddRange(New Object() {resources.GetString("cbHotKey.Items"), resources.GetString("cbHotKey.Items1"), resources.GetString("cbHotKey.Items2")})
        Me.cbHotKey.Name = "cbHotKey"
        Me.ToolTip1.SetToolTip(Me.cbHotKey, resources.GetString("cbHotKey.ToolTip"))
        '
        'Label7
        '
        Me.Label7.AccessibleDescription = Nothing
        Me.Label7.AccessibleName = Nothing
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Font = Nothing
        Me.Label7.Name = "Label7"
        Me.ToolTip1.SetToolTip(Me.Label7, resources.GetString("Label7.ToolTip"))
        '
        'cbShowUnsupportedProgramWarning
        '
        Me.cbShowUnsupportedProgramWarning.AccessibleDescription = Nothing
        Me.cbShowUnsupportedProgramWarning.AccessibleName = Nothing
        resources.ApplyResources(Me.cbShowUnsupportedProgramWarning, "cbShowUnsupportedProgramWarning")
        Me.cbShowUnsupportedProgramWarning.BackgroundImage = Nothing
        Me.cbShowUnsupportedProgramWarning.Font = Nothing
        Me.cbShowUnsupportedProgramWarning.Name = "cbShowUnsupportedProgramWarning"
        Me.cbShowUnsupportedProgramWarning.Tag = ""
        Me.ToolTip1.SetToolTip(Me.cbShowUnsupportedProgramWarning, resources.GetString("cbShowUnsupportedProgramWarning.ToolTip"))
        Me.cbShowUnsupportedProgramWarning.UseVisualStyleBackColor = True
        '
        'cbGUILanguage
        '
        Me.cbGUILanguage.AccessibleDescription = Nothing
        Me.cbGUILanguage.AccessibleName = Nothing
        resources.ApplyResources(Me.cbGUILanguage, "cbGUILanguage")
        Me.cbGUILanguage.BackgroundImage = Nothing
        Me.cbGUILanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGUILanguage.Font = Nothing
        Me.cbGUILanguage.FormattingEnabled = True
        Me.cbGUILanguage.Name = "cbGUILanguage"
        Me.ToolTip1.SetToolTip(Me.cbGUILanguage, resources.GetString("cbGUILanguage.ToolTip"))
        '
        'Label6
        '
        Me.Label6.AccessibleDescription = Nothing
        Me.Label6.AccessibleName = Nothing
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Font = Nothing
        Me.Label6.Name = "Label6"
        Me.ToolTip1.SetToolTip(Me.Label6, resources.GetString("Label6.ToolTip"))
        '
        'cbStartWithWindows
        '
        Me.cbStartWithWindows.AccessibleDescription = Nothing
        Me.cbStartWithWindows.AccessibleName = Nothing
        resources.ApplyResources(Me.cbStartWithWindows, "cbStartWithWindows")
        Me.cbStartWithWindows.BackgroundImage = Nothing
        Me.cbStartWithWindows.Font = Nothing
        Me.cbStartWithWindows.Name = "cbStartWithWindows"
        Me.ToolTip1.SetToolTip(Me.cbStartWithWindows, resources.GetString("cbStartWithWindows.ToolTip"))
        Me.cbStartWithWindows.UseVisualStyleBackColor = True
        '
        'cbExpandFirstDefinition
        '
        Me.cbExpandFirstDefinition.AccessibleDescription = Nothing
        Me.cbExpandFirstDefinition.AccessibleName = Nothing
        resources.ApplyResources(Me.cbExpandFirstDefinition, "cbExpandFirstDefinition")
        Me.cbExpandFirstDefinition.BackgroundImage = Nothing
        Me.cbExpandFirstDefinition.Font = Nothing
        Me.cbExpandFirstDefinition.Name = "cbExpandFirstDefinition"
        Me.ToolTip1.SetToolTip(Me.cbExpandFirstDefinition, resources.GetString("cbExpandFirstDefinition.ToolTip"))
        Me.cbExpandFirstDefinition.UseVisualStyleBackColor = True
        '
        'cbShowWikiStubs
        '
        Me.cbShowWikiStubs.AccessibleDescription = Nothing
        Me.cbShowWikiStubs.AccessibleName = Nothing
        resources.ApplyResources(Me.cbShowWikiStubs, "cbShowWikiStubs")
        Me.cbShowWikiStubs.BackgroundImage = Nothing
        Me.cbShowWikiStubs.Font = Nothing
        Me.cbShowWikiStubs.Name = "cbShowWikiStubs"
        Me.ToolTip1.SetToolTip(Me.cbShowWikiStubs, resources.GetString("cbShowWikiStubs.ToolTip"))
        Me.cbShowWikiStubs.UseVisualStyleBackColor = True
        '
        'cbShowSplashScreen
        '
        Me.cbShowSplashScreen.AccessibleDescription = Nothing
        Me.cbShowSplashScreen.AccessibleName = Nothing
        resources.ApplyResources(Me.cbShowSplashScreen, "cbShowSplashScreen")
        Me.cbShowSplashScreen.BackgroundImage = Nothing
        Me.cbShowSplashScreen.Font = Nothing
        Me.cbShowSplashScreen.Name = "cbShowSplashScreen"
        Me.ToolTip1.SetToolTip(Me.cbShowSplashScreen, resources.GetString("cbShowSplashScreen.ToolTip"))
        Me.cbShowSplashScreen.UseVisualStyleBackColor = True
        '
        'tpConnection
        '
        Me.tpConnection.AccessibleDescription = Nothing
        Me.tpConnection.AccessibleName = Nothing
        resources.ApplyResources(Me.tpConnection, "tpConnection")
        Me.tpConnection.BackgroundImage = Nothing
        Me.tpConnection.Controls.Add(Me.gbProxyDetails)
        Me.tpConnection.Controls.Add(Me.cbUseProxy)
        Me.tpConnection.Font = Nothing
        Me.tpConnection.Name = "tpConnection"
        Me.ToolTip1.SetToolTip(Me.tpConnection, resources.GetString("tpConnection.ToolTip"))
        Me.tpConnection.UseVisualStyleBackColor = True
        '
        'gbProxyDetails
        '
        Me.gbProxyDetails.AccessibleDescription = Nothing
        Me.gbProxyDetails.AccessibleName = Nothing
        resources.ApplyResources(Me.gbProxyDetails, "gbProxyDetails")
        Me.gbProxyDetails.BackgroundImage = Nothing
        Me.gbProxyDetails.Controls.Add(Me.cbProxyRequiresPassword)
        Me.gbProxyDetails.Controls.Add(Me.GroupBox2)
        Me.gbProxyDetails.Controls.Add(Me.tbProxyAddress)
        Me.gbProxyDetails.Controls.Add(Me.tbProxyPort)
        Me.gbProxyDetails.Controls.Add(Me.Label9)
        Me.gbProxyDetails.Controls.Add(Me.Label8)
        Me.gbProxyDetails.Font = Nothing
        Me.gbProxyDetails.Name = "gbProxyDetails"
        Me.gbProxyDetails.TabStop = False
        Me.ToolTip1.SetToolTip(Me.gbProxyDetails, resources.GetString("gbProxyDetails.ToolTip"))
        '
        'cbProxyRequiresPassword
        '
        Me.cbProxyRequiresPassword.AccessibleDescription = Nothing
        Me.cbProxyRequiresPassword.AccessibleName = Nothing
        resources.ApplyResources(Me.cbProxyRequiresPassword, "cbProxyRequiresPassword")
        Me.cbProxyRequiresPassword.BackgroundImage = Nothing
        Me.cbProxyRequiresPassword.Font = Nothing
        Me.cbProxyRequiresPassword.Name = "cbProxyRequiresPassword"
        Me.ToolTip1.SetToolTip(Me.cbProxyRequiresPassword, resources.GetString("cbProxyRequiresPassword.ToolTip"))
        Me.cbProxyRequiresPassword.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.AccessibleDescription = Nothing
        Me.GroupBox2.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.BackgroundImage = Nothing
        Me.GroupBox2.Controls.Add(Me.tbProxyPassword)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.tbProxyUserName)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Font = Nothing
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox2, resources.GetString("GroupBox2.ToolTip"))
        '
        'tbProxyPassword
        '
        Me.tbProxyPassword.AccessibleDescription = Nothing
        Me.tbProxyPassword.AccessibleName = Nothing
        resources.ApplyResources(Me.tbProxyPassword, "tbProxyPassword")
        Me.tbProxyPassword.BackgroundImage = Nothing
        Me.tbProxyPassword.Font = Nothing
        Me.tbProxyPassword.Name = "tbProxyPassword"
        Me.ToolTip1.SetToolTip(Me.tbProxyPassword, resources.GetString("tbProxyPassword.ToolTip"))
        '
        'Label11
        '
        Me.Label11.AccessibleDescription = Nothing
        Me.Label11.AccessibleName = Nothing
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Font = Nothing
        Me.Label11.Name = "Label11"
        Me.ToolTip1.SetToolTip(Me.Label11, resources.GetString("Label11.ToolTip"))
        '
        'tbProxyUserName
        '
        Me.tbProxyUserName.AccessibleDescription = Nothing
        Me.tbProxyUserName.AccessibleName = Nothing
        resources.ApplyResources(Me.tbProxyUserName, "tbProxyUserName")
        Me.tbProxyUserName.BackgroundImage = Nothing
        Me.tbProxyUserName.Font = Nothing
        Me.tbProxyUserName.Name = "tbProxyUserName"
        Me.ToolTip1.SetToolTip(Me.tbProxyUserName, resources.GetString("tbProxyUserName.ToolTip"))
        '
        'Label10
        '
        Me.Label10.AccessibleDescription = Nothing
        Me.Label10.AccessibleName = Nothing
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Font = Nothing
        Me.Label10.Name = "Label10"
        Me.ToolTip1.SetToolTip(Me.Label10, resources.GetString("Label10.ToolTip"))
        '
        'tbProxyAddress
        '
        Me.tbProxyAddress.AccessibleDescription = Nothing
        Me.tbProxyAddress.AccessibleName = Nothing
        resources.ApplyResources(Me.tbProxyAddress, "tbProxyAddress")
        Me.tbProxyAddress.BackgroundImage = Nothing
        Me.tbProxyAddress.Font = Nothing
        Me.tbProxyAddress.Name = "tbProxyAddress"
        Me.ToolTip1.SetToolTip(Me.tbProxyAddress, resources.GetString("tbProxyAddress.ToolTip"))
        '
        'tbProxyPort
        '
        Me.tbProxyPort.AccessibleDescription = Nothing
        Me.tbProxyPort.AccessibleName = Nothing
        resources.ApplyResources(Me.tbProxyPort, "tbProxyPort")
        Me.tbProxyPort.BackgroundImage = Nothing
        Me.tbProxyPort.Font = Nothing
        Me.tbProxyPort.Name = "tbProxyPort"
        Me.ToolTip1.SetToolTip(Me.tbProxyPort, resources.GetString("tbProxyPort.ToolTip"))
        '
        'Label9
        '
        Me.Label9.AccessibleDescription = Nothing
        Me.Label9.AccessibleName = Nothing
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Font = Nothing
        Me.Label9.Name = "Label9"
        Me.ToolTip1.SetToolTip(Me.Label9, resources.GetString("Label9.ToolTip"))
        '
        'Label8
        '
        Me.Label8.AccessibleDescription = Nothing
        Me.Label8.AccessibleName = Nothing
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Font = Nothing
        Me.Label8.Name = "Label8"
        Me.ToolTip1.SetToolTip(Me.Label8, resources.GetString("Label8.ToolTip"))
        '
        'cbUseProxy
        '
        Me.cbUseProxy.AccessibleDescription = Nothing
        Me.cbUseProxy.AccessibleName = Nothing
        resources.ApplyResources(Me.cbUseProxy, "cbUseProxy")
        Me.cbUseProxy.BackgroundImage = Nothing
        Me.cbUseProxy.Font = Nothing
        Me.cbUseProxy.Name = "cbUseProxy"
        Me.ToolTip1.SetToolTip(Me.cbUseProxy, resources.GetString("cbUseProxy.ToolTip"))
        Me.cbUseProxy.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'dlgSettings
        '
        Me.AcceptButton = Me.OK_Button
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSettings"
        Me.ShowInTaskbar = False
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.tpConnection.ResumeLayout(False)
        Me.tpConnection.PerformLayout()
        Me.gbProxyDetails.ResumeLayout(False)
        Me.gbProxyDetails.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbSelectedLanguages As System.Windows.Forms.ListBox
    Friend WithEvents lbAllLanguages As System.Windows.Forms.ListBox
    Friend WithEvents btnRemoveLanguage As System.Windows.Forms.Button
    Friend WithEvents btnAddLanguage As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents btnRemoveSource As System.Windows.Forms.Button
    Friend WithEvents btnAddSource As System.Windows.Forms.Button
    Friend WithEvents lbSelectedSources As System.Windows.Forms.ListBox
    Friend WithEvents lbAvailableSources As System.Windows.Forms.ListBox
    Friend WithEvents cbShowWikiStubs As System.Windows.Forms.CheckBox
    Friend WithEvents cbShowSplashScreen As System.Windows.Forms.CheckBox
    Friend WithEvents cbStartWithWindows As System.Windows.Forms.CheckBox
    Friend WithEvents cbExpandFirstDefinition As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbShowUnsupportedProgramWarning As System.Windows.Forms.CheckBox
    Friend WithEvents cbHotKey As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents cbUseCoolirisWallVideo As System.Windows.Forms.CheckBox
    Friend WithEvents cbGUILanguage As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbUseCoolirisWallPictures As System.Windows.Forms.CheckBox
    Friend WithEvents tpConnection As System.Windows.Forms.TabPage
    Friend WithEvents cbUseProxy As System.Windows.Forms.CheckBox
    Friend WithEvents gbProxyDetails As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents tbProxyPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tbProxyUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents tbProxyAddress As System.Windows.Forms.TextBox
    Friend WithEvents tbProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cbProxyRequiresPassword As System.Windows.Forms.CheckBox

End Class
