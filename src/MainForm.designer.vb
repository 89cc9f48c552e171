<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.RetrievalTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TaskbarNotificationIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.PelbenorContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FeedbackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisitForumMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpgradeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnableCaptureMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InviteFriendMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.CtrlPressTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SplashTimer = New System.Windows.Forms.Timer(Me.components)
        Me.UpgradeCheckTimer = New System.Windows.Forms.Timer(Me.components)
        Me.PelbenorContextMenu.SuspendLayout()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RetrievalTimer
        '
        Me.RetrievalTimer.Interval = 500
        '
        'TaskbarNotificationIcon
        '
        resources.ApplyResources(Me.TaskbarNotificationIcon, "TaskbarNotificationIcon")
        Me.TaskbarNotificationIcon.ContextMenuStrip = Me.PelbenorContextMenu
        '
        'PelbenorContextMenu
        '
        Me.PelbenorContextMenu.AccessibleDescription = Nothing
        Me.PelbenorContextMenu.AccessibleName = Nothing
        resources.ApplyResources(Me.PelbenorContextMenu, "PelbenorContextMenu")
        Me.PelbenorContextMenu.BackgroundImage = Nothing
        Me.PelbenorContextMenu.Font = Nothing
        Me.PelbenorContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem, Me.OpenToolStripMenuItem, Me.FeedbackToolStripMenuItem, Me.VisitForumMenuItem, Me.UpgradeToolStripMenuItem, Me.EnableCaptureMenuItem, Me.InviteFriendMenuItem, Me.AboutToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.PelbenorContextMenu.Name = "ContextMenuStrip1"
        Me.PelbenorContextMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.PelbenorContextMenu.ShowCheckMargin = True
        Me.PelbenorContextMenu.ShowImageMargin = False
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.AccessibleDescription = Nothing
        Me.SettingsToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.SettingsToolStripMenuItem, "SettingsToolStripMenuItem")
        Me.SettingsToolStripMenuItem.BackgroundImage = Nothing
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.AccessibleDescription = Nothing
        Me.OpenToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.OpenToolStripMenuItem, "OpenToolStripMenuItem")
        Me.OpenToolStripMenuItem.BackgroundImage = Nothing
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'FeedbackToolStripMenuItem
        '
        Me.FeedbackToolStripMenuItem.AccessibleDescription = Nothing
        Me.FeedbackToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.FeedbackToolStripMenuItem, "FeedbackToolStripMenuItem")
        Me.FeedbackToolStripMenuItem.BackgroundImage = Nothing
        Me.FeedbackToolStripMenuItem.Name = "FeedbackToolStripMenuItem"
        Me.FeedbackToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'VisitForumMenuItem
        '
        Me.VisitForumMenuItem.AccessibleDescription = Nothing
        Me.VisitForumMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.VisitForumMenuItem, "VisitForumMenuItem")
        Me.VisitForumMenuItem.BackgroundImage = Nothing
        Me.VisitForumMenuItem.Name = "VisitForumMenuItem"
        Me.VisitForumMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'UpgradeToolStripMenuItem
        '
        Me.UpgradeToolStripMenuItem.AccessibleDescription = Nothing
        Me.UpgradeToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.UpgradeToolStripMenuItem, "UpgradeToolStripMenuItem")
        Me.UpgradeToolStripMenuItem.BackgroundImage = Nothing
        Me.UpgradeToolStripMenuItem.Name = "UpgradeToolStripMenuItem"
        Me.UpgradeToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'EnableCaptureMenuItem
        '
        Me.EnableCaptureMenuItem.AccessibleDescription = Nothing
        Me.EnableCaptureMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.EnableCaptureMenuItem, "EnableCaptureMenuItem")
        Me.EnableCaptureMenuItem.BackgroundImage = Nothing
        Me.EnableCaptureMenuItem.Checked = True
        Me.EnableCaptureMenuItem.CheckOnClick = True
        Me.EnableCaptureMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.EnableCaptureMenuItem.Name = "EnableCaptureMenuItem"
        Me.EnableCaptureMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'InviteFriendMenuItem
        '
        Me.InviteFriendMenuItem.AccessibleDescription = Nothing
        Me.InviteFriendMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.InviteFriendMenuItem, "InviteFriendMenuItem")
        Me.InviteFriendMenuItem.BackgroundImage = Nothing
        Me.InviteFriendMenuItem.Name = "InviteFriendMenuItem"
        Me.InviteFriendMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.AccessibleDescription = Nothing
        Me.AboutToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.AboutToolStripMenuItem, "AboutToolStripMenuItem")
        Me.AboutToolStripMenuItem.BackgroundImage = Nothing
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.AccessibleDescription = Nothing
        Me.ExitToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.ExitToolStripMenuItem, "ExitToolStripMenuItem")
        Me.ExitToolStripMenuItem.BackgroundImage = Nothing
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'CtrlPressTimer
        '
        Me.CtrlPressTimer.Interval = 300
        '
        'SplashTimer
        '
        Me.SplashTimer.Interval = 1000
        '
        'UpgradeCheckTimer
        '
        Me.UpgradeCheckTimer.Interval = 5000
        '
        'MainForm
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.ControlBox = False
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.PelbenorContextMenu.ResumeLayout(False)
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TaskbarNotificationIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents PelbenorContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RetrievalTimer As System.Windows.Forms.Timer
    Friend WithEvents CtrlPressTimer As System.Windows.Forms.Timer
    Friend WithEvents SplashTimer As System.Windows.Forms.Timer
    Friend WithEvents FeedbackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpgradeCheckTimer As System.Windows.Forms.Timer
    Friend WithEvents UpgradeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnableCaptureMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VisitForumMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InviteFriendMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
