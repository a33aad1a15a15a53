<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_ArrayRead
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_ArrayRead))
        Me.CheckBox_Scrambled = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Mismatch = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Flanking = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ComboBox_Channel1ID = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox_NameID = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Channel2ID = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButton_Median = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Mean = New System.Windows.Forms.RadioButton()
        Me.ComboBox_Mode = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button_Cancel = New System.Windows.Forms.Button()
        Me.Button_Go = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout
        Me.GroupBox2.SuspendLayout
        Me.GroupBox3.SuspendLayout
        Me.SuspendLayout
        '
        'CheckBox_Scrambled
        '
        Me.CheckBox_Scrambled.AutoSize = true
        Me.CheckBox_Scrambled.Checked = true
        Me.CheckBox_Scrambled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Scrambled.Location = New System.Drawing.Point(17, 26)
        Me.CheckBox_Scrambled.Name = "CheckBox_Scrambled"
        Me.CheckBox_Scrambled.Size = New System.Drawing.Size(144, 17)
        Me.CheckBox_Scrambled.TabIndex = 1
        Me.CheckBox_Scrambled.Text = "Scrambled Control Oligos"
        Me.CheckBox_Scrambled.UseVisualStyleBackColor = true
        '
        'CheckBox_Mismatch
        '
        Me.CheckBox_Mismatch.AutoSize = true
        Me.CheckBox_Mismatch.Checked = true
        Me.CheckBox_Mismatch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Mismatch.Location = New System.Drawing.Point(17, 55)
        Me.CheckBox_Mismatch.Name = "CheckBox_Mismatch"
        Me.CheckBox_Mismatch.Size = New System.Drawing.Size(139, 17)
        Me.CheckBox_Mismatch.TabIndex = 2
        Me.CheckBox_Mismatch.Text = "Mismatch Control Oligos"
        Me.CheckBox_Mismatch.UseVisualStyleBackColor = true
        '
        'CheckBox_Flanking
        '
        Me.CheckBox_Flanking.AutoSize = true
        Me.CheckBox_Flanking.Checked = true
        Me.CheckBox_Flanking.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Flanking.Location = New System.Drawing.Point(17, 84)
        Me.CheckBox_Flanking.Name = "CheckBox_Flanking"
        Me.CheckBox_Flanking.Size = New System.Drawing.Size(134, 17)
        Me.CheckBox_Flanking.TabIndex = 3
        Me.CheckBox_Flanking.Text = "Flanking Control Oligos"
        Me.CheckBox_Flanking.UseVisualStyleBackColor = true
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBox_Scrambled)
        Me.GroupBox1.Controls.Add(Me.CheckBox_Mismatch)
        Me.GroupBox1.Controls.Add(Me.CheckBox_Flanking)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 121)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(176, 118)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Look For:"
        '
        'ComboBox_Channel1ID
        '
        Me.ComboBox_Channel1ID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Channel1ID.FormattingEnabled = true
        Me.ComboBox_Channel1ID.Location = New System.Drawing.Point(108, 49)
        Me.ComboBox_Channel1ID.Name = "ComboBox_Channel1ID"
        Me.ComboBox_Channel1ID.Size = New System.Drawing.Size(211, 21)
        Me.ComboBox_Channel1ID.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(41, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Channel 1:"
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(34, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Oligo Name:"
        '
        'ComboBox_NameID
        '
        Me.ComboBox_NameID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_NameID.FormattingEnabled = true
        Me.ComboBox_NameID.Location = New System.Drawing.Point(108, 20)
        Me.ComboBox_NameID.Name = "ComboBox_NameID"
        Me.ComboBox_NameID.Size = New System.Drawing.Size(211, 21)
        Me.ComboBox_NameID.TabIndex = 5
        '
        'ComboBox_Channel2ID
        '
        Me.ComboBox_Channel2ID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Channel2ID.FormattingEnabled = true
        Me.ComboBox_Channel2ID.Items.AddRange(New Object() {"None"})
        Me.ComboBox_Channel2ID.Location = New System.Drawing.Point(108, 76)
        Me.ComboBox_Channel2ID.Name = "ComboBox_Channel2ID"
        Me.ComboBox_Channel2ID.Size = New System.Drawing.Size(211, 21)
        Me.ComboBox_Channel2ID.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(41, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Channel 2:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButton_Median)
        Me.GroupBox2.Controls.Add(Me.RadioButton_Mean)
        Me.GroupBox2.Location = New System.Drawing.Point(194, 121)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(155, 118)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = false
        Me.GroupBox2.Text = "Handle Replicates by Using: "
        '
        'RadioButton_Median
        '
        Me.RadioButton_Median.AutoSize = true
        Me.RadioButton_Median.Location = New System.Drawing.Point(33, 69)
        Me.RadioButton_Median.Name = "RadioButton_Median"
        Me.RadioButton_Median.Size = New System.Drawing.Size(95, 17)
        Me.RadioButton_Median.TabIndex = 0
        Me.RadioButton_Median.Text = "Median Values"
        Me.RadioButton_Median.UseVisualStyleBackColor = true
        '
        'RadioButton_Mean
        '
        Me.RadioButton_Mean.AutoSize = true
        Me.RadioButton_Mean.Checked = true
        Me.RadioButton_Mean.Location = New System.Drawing.Point(33, 40)
        Me.RadioButton_Mean.Name = "RadioButton_Mean"
        Me.RadioButton_Mean.Size = New System.Drawing.Size(87, 17)
        Me.RadioButton_Mean.TabIndex = 0
        Me.RadioButton_Mean.TabStop = true
        Me.RadioButton_Mean.Text = "Mean Values"
        Me.RadioButton_Mean.UseVisualStyleBackColor = true
        '
        'ComboBox_Mode
        '
        Me.ComboBox_Mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Mode.FormattingEnabled = true
        Me.ComboBox_Mode.Items.AddRange(New Object() {"Channel1", "Channel2", "Ratio Channel1 / Channel2", "Ratio Channel2 / Channel1"})
        Me.ComboBox_Mode.Location = New System.Drawing.Point(138, 255)
        Me.ComboBox_Mode.Name = "ComboBox_Mode"
        Me.ComboBox_Mode.Size = New System.Drawing.Size(211, 21)
        Me.ComboBox_Mode.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Location = New System.Drawing.Point(51, 258)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Sort Results by:"
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Location = New System.Drawing.Point(12, 293)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(71, 26)
        Me.Button_Cancel.TabIndex = 8
        Me.Button_Cancel.Text = "Cancel"
        Me.Button_Cancel.UseVisualStyleBackColor = true
        '
        'Button_Go
        '
        Me.Button_Go.Location = New System.Drawing.Point(207, 293)
        Me.Button_Go.Name = "Button_Go"
        Me.Button_Go.Size = New System.Drawing.Size(142, 26)
        Me.Button_Go.TabIndex = 7
        Me.Button_Go.Text = "Process Results.."
        Me.Button_Go.UseVisualStyleBackColor = true
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.ComboBox_Channel1ID)
        Me.GroupBox3.Controls.Add(Me.ComboBox_Channel2ID)
        Me.GroupBox3.Controls.Add(Me.ComboBox_NameID)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(337, 111)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = false
        Me.GroupBox3.Text = "Identifiers:"
        '
        'Form_ArrayRead
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(356, 325)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Button_Cancel)
        Me.Controls.Add(Me.Button_Go)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ComboBox_Mode)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Name = "Form_ArrayRead"
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Process Array Results"
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.GroupBox2.ResumeLayout(false)
        Me.GroupBox2.PerformLayout
        Me.GroupBox3.ResumeLayout(false)
        Me.GroupBox3.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents CheckBox_Scrambled As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Mismatch As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Flanking As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox_Channel1ID As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_NameID As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Channel2ID As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton_Median As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Mean As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox_Mode As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents Button_Go As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
End Class
