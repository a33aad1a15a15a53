Partial Class Form_SetAxis
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextBox_Max As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_Min As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button_Apply As System.Windows.Forms.Button
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextBox_Max = New System.Windows.Forms.TextBox
        Me.TextBox_Min = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button_Apply = New System.Windows.Forms.Button
        Me.Button_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'TextBox_Max
        '
        Me.TextBox_Max.Location = New System.Drawing.Point(88, 48)
        Me.TextBox_Max.Name = "TextBox_Max"
        Me.TextBox_Max.Size = New System.Drawing.Size(80, 20)
        Me.TextBox_Max.TabIndex = 1
        '
        'TextBox_Min
        '
        Me.TextBox_Min.Location = New System.Drawing.Point(88, 16)
        Me.TextBox_Min.Name = "TextBox_Min"
        Me.TextBox_Min.Size = New System.Drawing.Size(80, 20)
        Me.TextBox_Min.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 23)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Max. Value:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 23)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Min. Value:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button_Apply
        '
        Me.Button_Apply.Location = New System.Drawing.Point(104, 88)
        Me.Button_Apply.Name = "Button_Apply"
        Me.Button_Apply.Size = New System.Drawing.Size(64, 23)
        Me.Button_Apply.TabIndex = 4
        Me.Button_Apply.Text = "Apply"
        '
        'Button_Cancel
        '
        Me.Button_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Cancel.Location = New System.Drawing.Point(24, 88)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(64, 23)
        Me.Button_Cancel.TabIndex = 3
        Me.Button_Cancel.Text = "Cancel"
        '
        'Form_SetAxis
        '
        Me.AcceptButton = Me.Button_Apply
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Button_Cancel
        Me.ClientSize = New System.Drawing.Size(194, 119)
        Me.Controls.Add(Me.Button_Apply)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox_Max)
        Me.Controls.Add(Me.TextBox_Min)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Form_SetAxis"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Set Axis"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
