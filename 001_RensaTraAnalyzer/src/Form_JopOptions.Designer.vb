<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_JopOptions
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

    Friend WithEvents Label_InpFile As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CB_Ok As System.Windows.Forms.Button
    Friend WithEvents CB_Cancel As System.Windows.Forms.Button
    Friend WithEvents Label_OutpFile As System.Windows.Forms.Label
    Friend WithEvents CB_OutpFile As System.Windows.Forms.Button
    Friend WithEvents TB_WindSize As System.Windows.Forms.TextBox
    Friend WithEvents TB_StepSize As System.Windows.Forms.TextBox
    Friend WithEvents CBo_Conf As System.Windows.Forms.ComboBox
    Friend WithEvents CBo_Orient As System.Windows.Forms.ComboBox
    Friend WithEvents CB_Def As System.Windows.Forms.Button
    Friend WithEvents CBo_Status As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_SizeMin As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_SizeMax As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_RScore As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label_InpFile = New System.Windows.Forms.Label
        Me.Label_OutpFile = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.CB_OutpFile = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.TB_WindSize = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TB_StepSize = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.CBo_Conf = New System.Windows.Forms.ComboBox
        Me.CBo_Orient = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.CB_Ok = New System.Windows.Forms.Button
        Me.CB_Cancel = New System.Windows.Forms.Button
        Me.CB_Def = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.ComboBox_RScore = New System.Windows.Forms.ComboBox
        Me.ComboBox_SizeMin = New System.Windows.Forms.ComboBox
        Me.ComboBox_SizeMax = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.CBo_Status = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label_InpFile
        '
        Me.Label_InpFile.BackColor = System.Drawing.Color.Gainsboro
        Me.Label_InpFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_InpFile.Location = New System.Drawing.Point(88, 16)
        Me.Label_InpFile.Name = "Label_InpFile"
        Me.Label_InpFile.Size = New System.Drawing.Size(360, 16)
        Me.Label_InpFile.TabIndex = 0
        Me.Label_InpFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_OutpFile
        '
        Me.Label_OutpFile.BackColor = System.Drawing.Color.White
        Me.Label_OutpFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_OutpFile.Location = New System.Drawing.Point(88, 40)
        Me.Label_OutpFile.Name = "Label_OutpFile"
        Me.Label_OutpFile.Size = New System.Drawing.Size(360, 16)
        Me.Label_OutpFile.TabIndex = 0
        Me.Label_OutpFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Input File:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CB_OutpFile
        '
        Me.CB_OutpFile.Location = New System.Drawing.Point(8, 36)
        Me.CB_OutpFile.Name = "CB_OutpFile"
        Me.CB_OutpFile.Size = New System.Drawing.Size(72, 24)
        Me.CB_OutpFile.TabIndex = 2
        Me.CB_OutpFile.Text = "Output File:"
        Me.CB_OutpFile.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(80, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Window Size:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TB_WindSize
        '
        Me.TB_WindSize.Location = New System.Drawing.Point(168, 24)
        Me.TB_WindSize.Name = "TB_WindSize"
        Me.TB_WindSize.Size = New System.Drawing.Size(72, 20)
        Me.TB_WindSize.TabIndex = 3
        Me.TB_WindSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(280, 26)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Step Size:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TB_StepSize
        '
        Me.TB_StepSize.Location = New System.Drawing.Point(344, 24)
        Me.TB_StepSize.Name = "TB_StepSize"
        Me.TB_StepSize.Size = New System.Drawing.Size(72, 20)
        Me.TB_StepSize.TabIndex = 3
        Me.TB_StepSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(88, 26)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 16)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Conformation:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CBo_Conf
        '
        Me.CBo_Conf.Items.AddRange(New Object() {"Linear", "Circular"})
        Me.CBo_Conf.Location = New System.Drawing.Point(168, 24)
        Me.CBo_Conf.Name = "CBo_Conf"
        Me.CBo_Conf.Size = New System.Drawing.Size(72, 21)
        Me.CBo_Conf.TabIndex = 4
        '
        'CBo_Orient
        '
        Me.CBo_Orient.Items.AddRange(New Object() {"Direct", "Reverse", "Both"})
        Me.CBo_Orient.Location = New System.Drawing.Point(344, 24)
        Me.CBo_Orient.Name = "CBo_Orient"
        Me.CBo_Orient.Size = New System.Drawing.Size(72, 21)
        Me.CBo_Orient.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(256, 26)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 16)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Orientation(s):"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CB_Ok
        '
        Me.CB_Ok.Location = New System.Drawing.Point(240, 344)
        Me.CB_Ok.Name = "CB_Ok"
        Me.CB_Ok.Size = New System.Drawing.Size(56, 24)
        Me.CB_Ok.TabIndex = 2
        Me.CB_Ok.Text = "Ok"
        '
        'CB_Cancel
        '
        Me.CB_Cancel.Location = New System.Drawing.Point(168, 344)
        Me.CB_Cancel.Name = "CB_Cancel"
        Me.CB_Cancel.Size = New System.Drawing.Size(56, 24)
        Me.CB_Cancel.TabIndex = 2
        Me.CB_Cancel.Text = "Cancel"
        '
        'CB_Def
        '
        Me.CB_Def.Location = New System.Drawing.Point(392, 336)
        Me.CB_Def.Name = "CB_Def"
        Me.CB_Def.Size = New System.Drawing.Size(56, 32)
        Me.CB_Def.TabIndex = 2
        Me.CB_Def.Text = "Load Defaults"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.ComboBox_RScore)
        Me.GroupBox2.Controls.Add(Me.ComboBox_SizeMin)
        Me.GroupBox2.Controls.Add(Me.ComboBox_SizeMax)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 200)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(432, 128)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Hairpin Filters"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(296, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 24)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Nucleotides"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(296, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 24)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Nucleotides"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(88, 56)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(128, 24)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Max. Hairpin Size:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBox_RScore
        '
        Me.ComboBox_RScore.Items.AddRange(New Object() {"Any"})
        Me.ComboBox_RScore.Location = New System.Drawing.Point(224, 96)
        Me.ComboBox_RScore.Name = "ComboBox_RScore"
        Me.ComboBox_RScore.Size = New System.Drawing.Size(64, 21)
        Me.ComboBox_RScore.TabIndex = 0
        '
        'ComboBox_SizeMin
        '
        Me.ComboBox_SizeMin.Items.AddRange(New Object() {"Any"})
        Me.ComboBox_SizeMin.Location = New System.Drawing.Point(224, 24)
        Me.ComboBox_SizeMin.Name = "ComboBox_SizeMin"
        Me.ComboBox_SizeMin.Size = New System.Drawing.Size(64, 21)
        Me.ComboBox_SizeMin.TabIndex = 0
        '
        'ComboBox_SizeMax
        '
        Me.ComboBox_SizeMax.Items.AddRange(New Object() {"Any"})
        Me.ComboBox_SizeMax.Location = New System.Drawing.Point(224, 56)
        Me.ComboBox_SizeMax.Name = "ComboBox_SizeMax"
        Me.ComboBox_SizeMax.Size = New System.Drawing.Size(64, 21)
        Me.ComboBox_SizeMax.TabIndex = 0
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(88, 96)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(128, 24)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Min. Hairpin Score:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(88, 24)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(128, 24)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "Min. Hairpin Size:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CBo_Status
        '
        Me.CBo_Status.Items.AddRange(New Object() {"New", "Done"})
        Me.CBo_Status.Location = New System.Drawing.Point(384, 64)
        Me.CBo_Status.Name = "CBo_Status"
        Me.CBo_Status.Size = New System.Drawing.Size(64, 21)
        Me.CBo_Status.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(304, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Job Status:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.Filter = "Mir Files (*.mir)|*.mir"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TB_WindSize)
        Me.GroupBox1.Controls.Add(Me.TB_StepSize)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 144)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(432, 48)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Folding Options"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.CBo_Conf)
        Me.GroupBox3.Controls.Add(Me.CBo_Orient)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 88)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(432, 48)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Sequence Settings"
        '
        'Form_JopOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(466, 375)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.CB_OutpFile)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label_InpFile)
        Me.Controls.Add(Me.Label_OutpFile)
        Me.Controls.Add(Me.CB_Ok)
        Me.Controls.Add(Me.CB_Cancel)
        Me.Controls.Add(Me.CB_Def)
        Me.Controls.Add(Me.CBo_Status)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "Form_JopOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Job Options"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
