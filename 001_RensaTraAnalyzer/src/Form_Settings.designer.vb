<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Settings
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

    Friend WithEvents TB_ScoreMaxLen As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TB_RepMaxLen As System.Windows.Forms.TextBox
    Friend WithEvents TB_SubMaxLen As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TB_BatchSize As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CB_Ok As System.Windows.Forms.Button
    Friend WithEvents CB_Cancel As System.Windows.Forms.Button
    Friend WithEvents CB_Def As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CB_Reset As System.Windows.Forms.Button
    Friend WithEvents RB_BatchAutomatic As System.Windows.Forms.RadioButton
    Friend WithEvents RB_BatchManual As System.Windows.Forms.RadioButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TB_ScoreMaxLen = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.TB_RepMaxLen = New System.Windows.Forms.TextBox
        Me.TB_SubMaxLen = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.TB_BatchSize = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.CB_Ok = New System.Windows.Forms.Button
        Me.CB_Cancel = New System.Windows.Forms.Button
        Me.CB_Def = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.CB_Reset = New System.Windows.Forms.Button
        Me.RB_BatchAutomatic = New System.Windows.Forms.RadioButton
        Me.RB_BatchManual = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'TB_ScoreMaxLen
        '
        Me.TB_ScoreMaxLen.Location = New System.Drawing.Point(224, 16)
        Me.TB_ScoreMaxLen.Name = "TB_ScoreMaxLen"
        Me.TB_ScoreMaxLen.Size = New System.Drawing.Size(64, 20)
        Me.TB_ScoreMaxLen.TabIndex = 3
        Me.TB_ScoreMaxLen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(104, 18)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(112, 16)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "- to Calculate Score:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(120, 42)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(96, 16)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "- to Assign RHPs:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TB_RepMaxLen
        '
        Me.TB_RepMaxLen.Location = New System.Drawing.Point(224, 40)
        Me.TB_RepMaxLen.Name = "TB_RepMaxLen"
        Me.TB_RepMaxLen.Size = New System.Drawing.Size(64, 20)
        Me.TB_RepMaxLen.TabIndex = 3
        Me.TB_RepMaxLen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TB_SubMaxLen
        '
        Me.TB_SubMaxLen.Location = New System.Drawing.Point(224, 64)
        Me.TB_SubMaxLen.Name = "TB_SubMaxLen"
        Me.TB_SubMaxLen.Size = New System.Drawing.Size(64, 20)
        Me.TB_SubMaxLen.TabIndex = 3
        Me.TB_SubMaxLen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(120, 66)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(96, 16)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "- to Assign SHPs:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TB_BatchSize
        '
        Me.TB_BatchSize.Location = New System.Drawing.Point(240, 104)
        Me.TB_BatchSize.Name = "TB_BatchSize"
        Me.TB_BatchSize.Size = New System.Drawing.Size(48, 20)
        Me.TB_BatchSize.TabIndex = 8
        Me.TB_BatchSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 24)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Batch Size:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CB_Ok
        '
        Me.CB_Ok.Location = New System.Drawing.Point(88, 144)
        Me.CB_Ok.Name = "CB_Ok"
        Me.CB_Ok.Size = New System.Drawing.Size(56, 24)
        Me.CB_Ok.TabIndex = 11
        Me.CB_Ok.Text = "Apply"
        '
        'CB_Cancel
        '
        Me.CB_Cancel.Location = New System.Drawing.Point(152, 144)
        Me.CB_Cancel.Name = "CB_Cancel"
        Me.CB_Cancel.Size = New System.Drawing.Size(56, 24)
        Me.CB_Cancel.TabIndex = 10
        Me.CB_Cancel.Text = "Cancel"
        '
        'CB_Def
        '
        Me.CB_Def.Location = New System.Drawing.Point(248, 144)
        Me.CB_Def.Name = "CB_Def"
        Me.CB_Def.Size = New System.Drawing.Size(56, 24)
        Me.CB_Def.TabIndex = 9
        Me.CB_Def.Text = "Default"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Max. HP Segment"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CB_Reset
        '
        Me.CB_Reset.Location = New System.Drawing.Point(8, 144)
        Me.CB_Reset.Name = "CB_Reset"
        Me.CB_Reset.Size = New System.Drawing.Size(56, 24)
        Me.CB_Reset.TabIndex = 9
        Me.CB_Reset.Text = "Reset"
        '
        'RB_BatchAutomatic
        '
        Me.RB_BatchAutomatic.Location = New System.Drawing.Point(88, 104)
        Me.RB_BatchAutomatic.Name = "RB_BatchAutomatic"
        Me.RB_BatchAutomatic.Size = New System.Drawing.Size(72, 24)
        Me.RB_BatchAutomatic.TabIndex = 12
        Me.RB_BatchAutomatic.Text = "automatic"
        '
        'RB_BatchManual
        '
        Me.RB_BatchManual.Location = New System.Drawing.Point(176, 104)
        Me.RB_BatchManual.Name = "RB_BatchManual"
        Me.RB_BatchManual.Size = New System.Drawing.Size(64, 24)
        Me.RB_BatchManual.TabIndex = 12
        Me.RB_BatchManual.Text = "specify:"
        '
        'Form_Settings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(312, 173)
        Me.Controls.Add(Me.RB_BatchAutomatic)
        Me.Controls.Add(Me.CB_Ok)
        Me.Controls.Add(Me.CB_Cancel)
        Me.Controls.Add(Me.CB_Def)
        Me.Controls.Add(Me.TB_BatchSize)
        Me.Controls.Add(Me.TB_ScoreMaxLen)
        Me.Controls.Add(Me.TB_RepMaxLen)
        Me.Controls.Add(Me.TB_SubMaxLen)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.CB_Reset)
        Me.Controls.Add(Me.RB_BatchManual)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Settings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
