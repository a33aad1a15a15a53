<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_ArrayOligos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_ArrayOligos))
        Me.CheckBox_Mismatch = New System.Windows.Forms.CheckBox
        Me.CheckBox_Flanking5p = New System.Windows.Forms.CheckBox
        Me.CheckBox_Flanking3p = New System.Windows.Forms.CheckBox
        Me.NumericUpDown_mirOligoSize = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown_FlankingDistance = New System.Windows.Forms.NumericUpDown
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.RadioButton_FlankingFromBase = New System.Windows.Forms.RadioButton
        Me.RadioButton_FlankingFromMiRNA = New System.Windows.Forms.RadioButton
        Me.Label9 = New System.Windows.Forms.Label
        Me.NumericUpDown_FlankingRepCount = New System.Windows.Forms.NumericUpDown
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.NumericUpDown_FlankingCount = New System.Windows.Forms.NumericUpDown
        Me.CheckBox_Flanking = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.NumericUpDown_MismatchRepCount = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown_MismatchNucCount = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.RadioButton_mirOligoFromTerminalLoop = New System.Windows.Forms.RadioButton
        Me.RadioButton_mirOligoFromApex = New System.Windows.Forms.RadioButton
        Me.CheckBox_Scrambled = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.NumericUpDown_ScrambledRepCount = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown_ScrambledCount = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown_mirOligoRepCount = New System.Windows.Forms.NumericUpDown
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label_OligoCount = New System.Windows.Forms.Label
        Me.Button_Go = New System.Windows.Forms.Button
        Me.Button_Cancel = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.NumericUpDown_3pOffset = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown_5pOffset = New System.Windows.Forms.NumericUpDown
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.TextBox_Linker3 = New System.Windows.Forms.TextBox
        Me.TextBox_Linker5 = New System.Windows.Forms.TextBox
        Me.CheckBox_Linker3 = New System.Windows.Forms.CheckBox
        Me.CheckBox_Linker5 = New System.Windows.Forms.CheckBox
        CType(Me.NumericUpDown_mirOligoSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_FlankingDistance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.NumericUpDown_FlankingRepCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_FlankingCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.NumericUpDown_MismatchRepCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_MismatchNucCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.NumericUpDown_ScrambledRepCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_ScrambledCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_mirOligoRepCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.NumericUpDown_3pOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_5pOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBox_Mismatch
        '
        Me.CheckBox_Mismatch.AutoSize = True
        Me.CheckBox_Mismatch.Checked = True
        Me.CheckBox_Mismatch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Mismatch.Location = New System.Drawing.Point(10, 0)
        Me.CheckBox_Mismatch.Name = "CheckBox_Mismatch"
        Me.CheckBox_Mismatch.Size = New System.Drawing.Size(142, 17)
        Me.CheckBox_Mismatch.TabIndex = 0
        Me.CheckBox_Mismatch.Text = "Mismatch Control Oligos:"
        Me.CheckBox_Mismatch.UseVisualStyleBackColor = True
        '
        'CheckBox_Flanking5p
        '
        Me.CheckBox_Flanking5p.AutoSize = True
        Me.CheckBox_Flanking5p.Checked = True
        Me.CheckBox_Flanking5p.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Flanking5p.Location = New System.Drawing.Point(229, 15)
        Me.CheckBox_Flanking5p.Name = "CheckBox_Flanking5p"
        Me.CheckBox_Flanking5p.Size = New System.Drawing.Size(74, 17)
        Me.CheckBox_Flanking5p.TabIndex = 0
        Me.CheckBox_Flanking5p.Text = "5'-Position"
        Me.CheckBox_Flanking5p.UseVisualStyleBackColor = True
        '
        'CheckBox_Flanking3p
        '
        Me.CheckBox_Flanking3p.AutoSize = True
        Me.CheckBox_Flanking3p.Checked = True
        Me.CheckBox_Flanking3p.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Flanking3p.Location = New System.Drawing.Point(229, 35)
        Me.CheckBox_Flanking3p.Name = "CheckBox_Flanking3p"
        Me.CheckBox_Flanking3p.Size = New System.Drawing.Size(74, 17)
        Me.CheckBox_Flanking3p.TabIndex = 0
        Me.CheckBox_Flanking3p.Text = "3'-Position"
        Me.CheckBox_Flanking3p.UseVisualStyleBackColor = True
        '
        'NumericUpDown_mirOligoSize
        '
        Me.NumericUpDown_mirOligoSize.Location = New System.Drawing.Point(109, 20)
        Me.NumericUpDown_mirOligoSize.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.NumericUpDown_mirOligoSize.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.NumericUpDown_mirOligoSize.Name = "NumericUpDown_mirOligoSize"
        Me.NumericUpDown_mirOligoSize.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDown_mirOligoSize.TabIndex = 1
        Me.NumericUpDown_mirOligoSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_mirOligoSize.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'NumericUpDown_FlankingDistance
        '
        Me.NumericUpDown_FlankingDistance.Location = New System.Drawing.Point(62, 66)
        Me.NumericUpDown_FlankingDistance.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown_FlankingDistance.Name = "NumericUpDown_FlankingDistance"
        Me.NumericUpDown_FlankingDistance.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDown_FlankingDistance.TabIndex = 1
        Me.NumericUpDown_FlankingDistance.Value = New Decimal(New Integer() {25, 0, 0, 0})
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.RadioButton_FlankingFromBase)
        Me.GroupBox1.Controls.Add(Me.RadioButton_FlankingFromMiRNA)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.NumericUpDown_FlankingRepCount)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.CheckBox_Flanking5p)
        Me.GroupBox1.Controls.Add(Me.NumericUpDown_FlankingCount)
        Me.GroupBox1.Controls.Add(Me.NumericUpDown_FlankingDistance)
        Me.GroupBox1.Controls.Add(Me.CheckBox_Flanking)
        Me.GroupBox1.Controls.Add(Me.CheckBox_Flanking3p)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 162)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(406, 98)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(339, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Replicates:"
        '
        'RadioButton_FlankingFromBase
        '
        Me.RadioButton_FlankingFromBase.AutoSize = True
        Me.RadioButton_FlankingFromBase.Location = New System.Drawing.Point(236, 68)
        Me.RadioButton_FlankingFromBase.Name = "RadioButton_FlankingFromBase"
        Me.RadioButton_FlankingFromBase.Size = New System.Drawing.Size(85, 17)
        Me.RadioButton_FlankingFromBase.TabIndex = 3
        Me.RadioButton_FlankingFromBase.Text = "Hairpin Base"
        Me.RadioButton_FlankingFromBase.UseVisualStyleBackColor = True
        '
        'RadioButton_FlankingFromMiRNA
        '
        Me.RadioButton_FlankingFromMiRNA.AutoSize = True
        Me.RadioButton_FlankingFromMiRNA.Checked = True
        Me.RadioButton_FlankingFromMiRNA.Location = New System.Drawing.Point(151, 68)
        Me.RadioButton_FlankingFromMiRNA.Name = "RadioButton_FlankingFromMiRNA"
        Me.RadioButton_FlankingFromMiRNA.Size = New System.Drawing.Size(85, 17)
        Me.RadioButton_FlankingFromMiRNA.TabIndex = 3
        Me.RadioButton_FlankingFromMiRNA.TabStop = True
        Me.RadioButton_FlankingFromMiRNA.Text = "miRNA Oligo"
        Me.RadioButton_FlankingFromMiRNA.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(2, 25)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(54, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Generate:"
        '
        'NumericUpDown_FlankingRepCount
        '
        Me.NumericUpDown_FlankingRepCount.Location = New System.Drawing.Point(342, 48)
        Me.NumericUpDown_FlankingRepCount.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown_FlankingRepCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_FlankingRepCount.Name = "NumericUpDown_FlankingRepCount"
        Me.NumericUpDown_FlankingRepCount.Size = New System.Drawing.Size(49, 20)
        Me.NumericUpDown_FlankingRepCount.TabIndex = 1
        Me.NumericUpDown_FlankingRepCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_FlankingRepCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(112, 25)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(110, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "flanking oligo each in:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(110, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "nt from"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 70)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Distance:"
        '
        'NumericUpDown_FlankingCount
        '
        Me.NumericUpDown_FlankingCount.Location = New System.Drawing.Point(62, 23)
        Me.NumericUpDown_FlankingCount.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown_FlankingCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_FlankingCount.Name = "NumericUpDown_FlankingCount"
        Me.NumericUpDown_FlankingCount.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDown_FlankingCount.TabIndex = 1
        Me.NumericUpDown_FlankingCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_FlankingCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'CheckBox_Flanking
        '
        Me.CheckBox_Flanking.AutoSize = True
        Me.CheckBox_Flanking.Checked = True
        Me.CheckBox_Flanking.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Flanking.Location = New System.Drawing.Point(9, 0)
        Me.CheckBox_Flanking.Name = "CheckBox_Flanking"
        Me.CheckBox_Flanking.Size = New System.Drawing.Size(137, 17)
        Me.CheckBox_Flanking.TabIndex = 0
        Me.CheckBox_Flanking.Text = "Flanking Control Oligos:"
        Me.CheckBox_Flanking.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.NumericUpDown_MismatchRepCount)
        Me.GroupBox2.Controls.Add(Me.NumericUpDown_MismatchNucCount)
        Me.GroupBox2.Controls.Add(Me.CheckBox_Mismatch)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 94)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(406, 59)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(339, 12)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(60, 13)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Replicates:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 29)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(132, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Introduce Mismatch every:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(195, 29)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(16, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "nt"
        '
        'NumericUpDown_MismatchRepCount
        '
        Me.NumericUpDown_MismatchRepCount.Location = New System.Drawing.Point(342, 29)
        Me.NumericUpDown_MismatchRepCount.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown_MismatchRepCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_MismatchRepCount.Name = "NumericUpDown_MismatchRepCount"
        Me.NumericUpDown_MismatchRepCount.Size = New System.Drawing.Size(49, 20)
        Me.NumericUpDown_MismatchRepCount.TabIndex = 1
        Me.NumericUpDown_MismatchRepCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_MismatchRepCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericUpDown_MismatchNucCount
        '
        Me.NumericUpDown_MismatchNucCount.Location = New System.Drawing.Point(145, 26)
        Me.NumericUpDown_MismatchNucCount.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown_MismatchNucCount.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.NumericUpDown_MismatchNucCount.Name = "NumericUpDown_MismatchNucCount"
        Me.NumericUpDown_MismatchNucCount.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDown_MismatchNucCount.TabIndex = 1
        Me.NumericUpDown_MismatchNucCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_MismatchNucCount.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(43, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(57, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Oligo Size:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(158, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(16, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "nt"
        '
        'RadioButton_mirOligoFromTerminalLoop
        '
        Me.RadioButton_mirOligoFromTerminalLoop.AutoSize = True
        Me.RadioButton_mirOligoFromTerminalLoop.Checked = True
        Me.RadioButton_mirOligoFromTerminalLoop.Location = New System.Drawing.Point(106, 51)
        Me.RadioButton_mirOligoFromTerminalLoop.Name = "RadioButton_mirOligoFromTerminalLoop"
        Me.RadioButton_mirOligoFromTerminalLoop.Size = New System.Drawing.Size(92, 17)
        Me.RadioButton_mirOligoFromTerminalLoop.TabIndex = 3
        Me.RadioButton_mirOligoFromTerminalLoop.TabStop = True
        Me.RadioButton_mirOligoFromTerminalLoop.Text = "Terminal Loop"
        Me.RadioButton_mirOligoFromTerminalLoop.UseVisualStyleBackColor = True
        '
        'RadioButton_mirOligoFromApex
        '
        Me.RadioButton_mirOligoFromApex.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.RadioButton_mirOligoFromApex.AutoSize = True
        Me.RadioButton_mirOligoFromApex.Location = New System.Drawing.Point(200, 52)
        Me.RadioButton_mirOligoFromApex.Name = "RadioButton_mirOligoFromApex"
        Me.RadioButton_mirOligoFromApex.Size = New System.Drawing.Size(85, 17)
        Me.RadioButton_mirOligoFromApex.TabIndex = 3
        Me.RadioButton_mirOligoFromApex.Text = "Hairpin Apex"
        Me.RadioButton_mirOligoFromApex.UseVisualStyleBackColor = True
        '
        'CheckBox_Scrambled
        '
        Me.CheckBox_Scrambled.AutoSize = True
        Me.CheckBox_Scrambled.Location = New System.Drawing.Point(8, 0)
        Me.CheckBox_Scrambled.Name = "CheckBox_Scrambled"
        Me.CheckBox_Scrambled.Size = New System.Drawing.Size(147, 17)
        Me.CheckBox_Scrambled.TabIndex = 0
        Me.CheckBox_Scrambled.Text = "Scrambled Control Oligos:"
        Me.CheckBox_Scrambled.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CheckBox_Scrambled)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.NumericUpDown_ScrambledRepCount)
        Me.GroupBox3.Controls.Add(Me.NumericUpDown_ScrambledCount)
        Me.GroupBox3.Location = New System.Drawing.Point(18, 25)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(404, 60)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(117, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(87, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "scrambled Oligos"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(337, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(60, 13)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Replicates:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(4, 30)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(54, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Generate:"
        '
        'NumericUpDown_ScrambledRepCount
        '
        Me.NumericUpDown_ScrambledRepCount.Location = New System.Drawing.Point(340, 32)
        Me.NumericUpDown_ScrambledRepCount.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown_ScrambledRepCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_ScrambledRepCount.Name = "NumericUpDown_ScrambledRepCount"
        Me.NumericUpDown_ScrambledRepCount.Size = New System.Drawing.Size(49, 20)
        Me.NumericUpDown_ScrambledRepCount.TabIndex = 1
        Me.NumericUpDown_ScrambledRepCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_ScrambledRepCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericUpDown_ScrambledCount
        '
        Me.NumericUpDown_ScrambledCount.Location = New System.Drawing.Point(66, 28)
        Me.NumericUpDown_ScrambledCount.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown_ScrambledCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_ScrambledCount.Name = "NumericUpDown_ScrambledCount"
        Me.NumericUpDown_ScrambledCount.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDown_ScrambledCount.TabIndex = 1
        Me.NumericUpDown_ScrambledCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_ScrambledCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericUpDown_mirOligoRepCount
        '
        Me.NumericUpDown_mirOligoRepCount.Location = New System.Drawing.Point(321, 63)
        Me.NumericUpDown_mirOligoRepCount.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown_mirOligoRepCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_mirOligoRepCount.Name = "NumericUpDown_mirOligoRepCount"
        Me.NumericUpDown_mirOligoRepCount.Size = New System.Drawing.Size(49, 20)
        Me.NumericUpDown_mirOligoRepCount.TabIndex = 1
        Me.NumericUpDown_mirOligoRepCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_mirOligoRepCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(318, 47)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(60, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Replicates:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(11, 15)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(118, 13)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "Total Number of Oligos:"
        '
        'Label_OligoCount
        '
        Me.Label_OligoCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_OligoCount.Location = New System.Drawing.Point(136, 12)
        Me.Label_OligoCount.Name = "Label_OligoCount"
        Me.Label_OligoCount.Size = New System.Drawing.Size(100, 26)
        Me.Label_OligoCount.TabIndex = 5
        '
        'Button_Go
        '
        Me.Button_Go.Location = New System.Drawing.Point(365, 286)
        Me.Button_Go.Name = "Button_Go"
        Me.Button_Go.Size = New System.Drawing.Size(107, 29)
        Me.Button_Go.TabIndex = 6
        Me.Button_Go.Text = "Generate Oligos"
        Me.Button_Go.UseVisualStyleBackColor = True
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Location = New System.Drawing.Point(14, 286)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(71, 29)
        Me.Button_Cancel.TabIndex = 6
        Me.Button_Cancel.Text = "Cancel"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(560, 467)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.RadioButton_mirOligoFromApex)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Controls.Add(Me.Label20)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.NumericUpDown_mirOligoSize)
        Me.GroupBox4.Controls.Add(Me.NumericUpDown_3pOffset)
        Me.GroupBox4.Controls.Add(Me.RadioButton_mirOligoFromTerminalLoop)
        Me.GroupBox4.Controls.Add(Me.NumericUpDown_5pOffset)
        Me.GroupBox4.Controls.Add(Me.NumericUpDown_mirOligoRepCount)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Location = New System.Drawing.Point(13, 43)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(381, 132)
        Me.GroupBox4.TabIndex = 8
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "miRNA Oligos"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(8, 103)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(95, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Offset:  5p-oligo by"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(271, 103)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(16, 13)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "nt"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(26, 53)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(74, 13)
        Me.Label20.TabIndex = 2
        Me.Label20.Text = "Measure from:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(149, 103)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(73, 13)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "nt, 3p-oligo by"
        '
        'NumericUpDown_3pOffset
        '
        Me.NumericUpDown_3pOffset.Location = New System.Drawing.Point(224, 99)
        Me.NumericUpDown_3pOffset.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown_3pOffset.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.NumericUpDown_3pOffset.Name = "NumericUpDown_3pOffset"
        Me.NumericUpDown_3pOffset.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDown_3pOffset.TabIndex = 1
        Me.NumericUpDown_3pOffset.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'NumericUpDown_5pOffset
        '
        Me.NumericUpDown_5pOffset.Location = New System.Drawing.Point(105, 100)
        Me.NumericUpDown_5pOffset.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown_5pOffset.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_5pOffset.Name = "NumericUpDown_5pOffset"
        Me.NumericUpDown_5pOffset.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDown_5pOffset.TabIndex = 1
        Me.NumericUpDown_5pOffset.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDown_5pOffset.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.GroupBox3)
        Me.GroupBox5.Controls.Add(Me.GroupBox2)
        Me.GroupBox5.Controls.Add(Me.GroupBox1)
        Me.GroupBox5.Cursor = System.Windows.Forms.Cursors.Default
        Me.GroupBox5.Location = New System.Drawing.Point(400, 12)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(428, 268)
        Me.GroupBox5.TabIndex = 9
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Control Oligos"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.TextBox_Linker3)
        Me.GroupBox6.Controls.Add(Me.TextBox_Linker5)
        Me.GroupBox6.Controls.Add(Me.CheckBox_Linker3)
        Me.GroupBox6.Controls.Add(Me.CheckBox_Linker5)
        Me.GroupBox6.Location = New System.Drawing.Point(14, 181)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(380, 99)
        Me.GroupBox6.TabIndex = 10
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Attach Linkers:"
        '
        'TextBox_Linker3
        '
        Me.TextBox_Linker3.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_Linker3.Location = New System.Drawing.Point(76, 58)
        Me.TextBox_Linker3.Name = "TextBox_Linker3"
        Me.TextBox_Linker3.Size = New System.Drawing.Size(293, 20)
        Me.TextBox_Linker3.TabIndex = 0
        '
        'TextBox_Linker5
        '
        Me.TextBox_Linker5.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_Linker5.Location = New System.Drawing.Point(76, 25)
        Me.TextBox_Linker5.Name = "TextBox_Linker5"
        Me.TextBox_Linker5.Size = New System.Drawing.Size(293, 20)
        Me.TextBox_Linker5.TabIndex = 0
        '
        'CheckBox_Linker3
        '
        Me.CheckBox_Linker3.AutoSize = True
        Me.CheckBox_Linker3.Location = New System.Drawing.Point(10, 62)
        Me.CheckBox_Linker3.Name = "CheckBox_Linker3"
        Me.CheckBox_Linker3.Size = New System.Drawing.Size(69, 17)
        Me.CheckBox_Linker3.TabIndex = 0
        Me.CheckBox_Linker3.Text = "3'-Linker:"
        Me.CheckBox_Linker3.UseVisualStyleBackColor = True
        '
        'CheckBox_Linker5
        '
        Me.CheckBox_Linker5.AutoSize = True
        Me.CheckBox_Linker5.Location = New System.Drawing.Point(10, 28)
        Me.CheckBox_Linker5.Name = "CheckBox_Linker5"
        Me.CheckBox_Linker5.Size = New System.Drawing.Size(69, 17)
        Me.CheckBox_Linker5.TabIndex = 0
        Me.CheckBox_Linker5.Text = "5'-Linker:"
        Me.CheckBox_Linker5.UseVisualStyleBackColor = True
        '
        'Form_ArrayOligos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(835, 322)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button_Cancel)
        Me.Controls.Add(Me.Button_Go)
        Me.Controls.Add(Me.Label_OligoCount)
        Me.Controls.Add(Me.Label15)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_ArrayOligos"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Microarray Design"
        CType(Me.NumericUpDown_mirOligoSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_FlankingDistance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.NumericUpDown_FlankingRepCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_FlankingCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.NumericUpDown_MismatchRepCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_MismatchNucCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.NumericUpDown_ScrambledRepCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_ScrambledCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_mirOligoRepCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.NumericUpDown_3pOffset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_5pOffset, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBox_Mismatch As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Flanking5p As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Flanking3p As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown_mirOligoSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown_FlankingDistance As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton_FlankingFromBase As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_FlankingFromMiRNA As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents RadioButton_mirOligoFromTerminalLoop As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_mirOligoFromApex As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox_Flanking As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Scrambled As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_FlankingCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_ScrambledRepCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown_ScrambledCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown_MismatchNucCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_MismatchRepCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown_mirOligoRepCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label_OligoCount As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_FlankingRepCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button_Go As System.Windows.Forms.Button
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_Linker5 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_Linker5 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox_Linker3 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_Linker3 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown_5pOffset As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown_3pOffset As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label20 As System.Windows.Forms.Label
End Class
