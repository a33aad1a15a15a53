Partial Class Form_Wait
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label_Message As System.Windows.Forms.Label
    Friend WithEvents Button_Abort As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label_Message = New System.Windows.Forms.Label()
        Me.Button_Abort = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label_Message
        '
        Me.Label_Message.Location = New System.Drawing.Point(16, 16)
        Me.Label_Message.Name = "Label_Message"
        Me.Label_Message.Size = New System.Drawing.Size(296, 56)
        Me.Label_Message.TabIndex = 0
        Me.Label_Message.Text = "Working..."
        '
        'Button_Abort
        '
        Me.Button_Abort.Location = New System.Drawing.Point(128, 80)
        Me.Button_Abort.Name = "Button_Abort"
        Me.Button_Abort.Size = New System.Drawing.Size(64, 24)
        Me.Button_Abort.TabIndex = 1
        Me.Button_Abort.Text = "Abort"
        '
        'Form_Wait
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(328, 111)
        Me.Controls.Add(Me.Button_Abort)
        Me.Controls.Add(Me.Label_Message)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Form_Wait"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Please Wait..."
        Me.ResumeLayout(False)

    End Sub

End Class
