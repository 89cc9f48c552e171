<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HookForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HookForm))
        Me.MouseHook1 = New WindowsHookLib.MouseHook
        Me.KeyboardHook1 = New WindowsHookLib.KeyboardHook
        Me.tmrDelayHooks = New System.Windows.Forms.Timer(Me.components)
        Me.RetrievalTimer = New System.Windows.Forms.Timer(Me.components)
        Me.CtrlPressTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'tmrDelayHooks
        '
        Me.tmrDelayHooks.Interval = 5000
        '
        'RetrievalTimer
        '
        Me.RetrievalTimer.Interval = 2000
        '
        'CtrlPressTimer
        '
        Me.CtrlPressTimer.Interval = 200
        '
        'HookForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(0, 0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "HookForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "HookForm"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MouseHook1 As WindowsHookLib.MouseHook
    Friend WithEvents KeyboardHook1 As WindowsHookLib.KeyboardHook
    Friend WithEvents tmrDelayHooks As System.Windows.Forms.Timer
    Friend WithEvents RetrievalTimer As System.Windows.Forms.Timer
    Friend WithEvents CtrlPressTimer As System.Windows.Forms.Timer
End Class
