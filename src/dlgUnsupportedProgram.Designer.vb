<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgUnsupportedProgram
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgUnsupportedProgram))
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblMessageTemplate = New System.Windows.Forms.Label()
        Me.cbDontShowAgain = New System.Windows.Forms.CheckBox()
        Me.lblThisProgram = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.AccessibleDescription = Nothing
        Me.OK_Button.AccessibleName = Nothing
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.BackgroundImage = Nothing
        Me.OK_Button.Font = Nothing
        Me.OK_Button.Name = "OK_Button"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AccessibleDescription = Nothing
        Me.TableLayoutPanel1.AccessibleName = Nothing
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.BackgroundImage = Nothing
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Font = Nothing
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'lblMessageTemplate
        '
        Me.lblMessageTemplate.AccessibleDescription = Nothing
        Me.lblMessageTemplate.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMessageTemplate, "lblMessageTemplate")
        Me.lblMessageTemplate.Font = Nothing
        Me.lblMessageTemplate.Name = "lblMessageTemplate"
        '
        'cbDontShowAgain
        '
        Me.cbDontShowAgain.AccessibleDescription = Nothing
        Me.cbDontShowAgain.AccessibleName = Nothing
        resources.ApplyResources(Me.cbDontShowAgain, "cbDontShowAgain")
        Me.cbDontShowAgain.BackgroundImage = Nothing
        Me.cbDontShowAgain.Font = Nothing
        Me.cbDontShowAgain.Name = "cbDontShowAgain"
        Me.cbDontShowAgain.UseVisualStyleBackColor = True
        '
        'lblThisProgram
        '
        Me.lblThisProgram.AccessibleDescription = Nothing
        Me.lblThisProgram.AccessibleName = Nothing
        resources.ApplyResources(Me.lblThisProgram, "lblThisProgram")
        Me.lblThisProgram.Font = Nothing
        Me.lblThisProgram.Name = "lblThisProgram"
        '
        'lblMessage
        '
        Me.lblMessage.AccessibleDescription = Nothing
        Me.lblMessage.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMessage, "lblMessage")
        Me.lblMessage.Font = Nothing
        Me.lblMessage.Name = "lblMessage"
        '
        'dlgUnsupportedProgram
        '
        Me.AcceptButton = Me.OK_Button
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblThisProgram)
        Me.Controls.Add(Me.cbDontShowAgain)
        Me.Controls.Add(Me.lblMessageTemplate)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgUnsupportedProgram"
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblMessageTemplate As System.Windows.Forms.Label
    Friend WithEvents cbDontShowAgain As System.Windows.Forms.CheckBox
    Friend WithEvents lblThisProgram As System.Windows.Forms.Label
    Friend WithEvents lblMessage As System.Windows.Forms.Label

End Class
