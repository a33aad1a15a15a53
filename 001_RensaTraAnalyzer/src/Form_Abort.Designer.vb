<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Abort
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button_Abort As System.Windows.Forms.Button
    Friend WithEvents Button_FinishJob As System.Windows.Forms.Button
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Pause As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button_Abort = New System.Windows.Forms.Button
        Me.Button_FinishJob = New System.Windows.Forms.Button
        Me.Button_Cancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button_Pause = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Button_Abort
        '
        Me.Button_Abort.Location = New System.Drawing.Point(24, 40)
        Me.Button_Abort.Name = "Button_Abort"
        Me.Button_Abort.Size = New System.Drawing.Size(136, 32)
        Me.Button_Abort.TabIndex = 0
        Me.Button_Abort.Text = "Yes"
        '
        'Button_FinishJob
        '
        Me.Button_FinishJob.Location = New System.Drawing.Point(24, 160)
        Me.Button_FinishJob.Name = "Button_FinishJob"
        Me.Button_FinishJob.Size = New System.Drawing.Size(136, 32)
        Me.Button_FinishJob.TabIndex = 0
        Me.Button_FinishJob.Text = "Finish Current Job, Then Abort"
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Location = New System.Drawing.Point(24, 80)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(136, 32)
        Me.Button_Cancel.TabIndex = 0
        Me.Button_Cancel.Text = "No"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 23)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Abort Processing?"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button_Pause
        '
        Me.Button_Pause.Location = New System.Drawing.Point(24, 120)
        Me.Button_Pause.Name = "Button_Pause"
        Me.Button_Pause.Size = New System.Drawing.Size(136, 32)
        Me.Button_Pause.TabIndex = 0
        Me.Button_Pause.Text = "Pause"
        '
        'Form_Abort
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(186, 207)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button_Abort)
        Me.Controls.Add(Me.Button_FinishJob)
        Me.Controls.Add(Me.Button_Cancel)
        Me.Controls.Add(Me.Button_Pause)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Abort"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Confirm: Abort Processing"
        Me.ResumeLayout(False)

    End Sub

End Class
