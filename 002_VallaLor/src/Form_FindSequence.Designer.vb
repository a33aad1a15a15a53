<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_FindSequence
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_Sequence As System.Windows.Forms.TextBox
    Friend WithEvents Button_Find As System.Windows.Forms.Button
    Friend WithEvents Button_Next As System.Windows.Forms.Button
    Friend WithEvents Label_Hit As System.Windows.Forms.Label
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox_Sequence = New System.Windows.Forms.TextBox
        Me.Button_Find = New System.Windows.Forms.Button
        Me.Button_Next = New System.Windows.Forms.Button
        Me.Label_Hit = New System.Windows.Forms.Label
        Me.Button_OK = New System.Windows.Forms.Button
        Me.Button_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 20)
        Me.Label1.Text = "Sequence:"
        '
        'TextBox_Sequence
        '
        Me.TextBox_Sequence.Location = New System.Drawing.Point(84, 10)
        Me.TextBox_Sequence.Name = "TextBox_Sequence"
        Me.TextBox_Sequence.Size = New System.Drawing.Size(260, 20)
        Me.TextBox_Sequence.TabIndex = 0
        '
        'Button_Find
        '
        Me.Button_Find.Location = New System.Drawing.Point(84, 40)
        Me.Button_Find.Name = "Button_Find"
        Me.Button_Find.Size = New System.Drawing.Size(75, 24)
        Me.Button_Find.TabIndex = 1
        Me.Button_Find.Text = "Find"
        '
        'Button_Next
        '
        Me.Button_Next.Enabled = False
        Me.Button_Next.Location = New System.Drawing.Point(165, 40)
        Me.Button_Next.Name = "Button_Next"
        Me.Button_Next.Size = New System.Drawing.Size(75, 24)
        Me.Button_Next.TabIndex = 2
        Me.Button_Next.Text = "Next"
        '
        'Label_Hit
        '
        Me.Label_Hit.Location = New System.Drawing.Point(12, 72)
        Me.Label_Hit.Name = "Label_Hit"
        Me.Label_Hit.Size = New System.Drawing.Size(332, 20)
        '
        'Button_OK
        '
        Me.Button_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button_OK.Location = New System.Drawing.Point(188, 100)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(75, 24)
        Me.Button_OK.TabIndex = 3
        Me.Button_OK.Text = "OK"
        '
        'Button_Cancel
        '
        Me.Button_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Cancel.Location = New System.Drawing.Point(269, 100)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(75, 24)
        Me.Button_Cancel.TabIndex = 4
        Me.Button_Cancel.Text = "Cancel"
        '
        'Form_FindSequence
        '
        Me.AcceptButton = Me.Button_Find
        Me.CancelButton = Me.Button_Cancel
        Me.ClientSize = New System.Drawing.Size(356, 134)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox_Sequence)
        Me.Controls.Add(Me.Button_Find)
        Me.Controls.Add(Me.Button_Next)
        Me.Controls.Add(Me.Label_Hit)
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Button_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_FindSequence"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find Sequence"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
