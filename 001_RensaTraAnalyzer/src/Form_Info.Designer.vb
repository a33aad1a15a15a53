<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Info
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

    Friend WithEvents TextBox_Info As System.Windows.Forms.TextBox
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextBox_Info = New System.Windows.Forms.TextBox
        Me.Button_OK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'TextBox_Info
        '
        Me.TextBox_Info.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox_Info.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.TextBox_Info.Multiline = True
        Me.TextBox_Info.Name = "TextBox_Info"
        Me.TextBox_Info.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox_Info.TabIndex = 0
        Me.TextBox_Info.WordWrap = False
        '
        'Button_OK
        '
        Me.Button_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button_OK.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(75, 24)
        Me.Button_OK.TabIndex = 1
        Me.Button_OK.Text = "OK"
        '
        'Form_Info
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(480, 360)
        Me.Controls.Add(Me.TextBox_Info)
        Me.Controls.Add(Me.Button_OK)
        Me.Name = "Form_Info"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Info"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
