<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_ArrayImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_ArrayImport))
        Me.GroupBox_Identifiers = New System.Windows.Forms.GroupBox()
        Me.Button_UnselectAll = New System.Windows.Forms.Button()
        Me.Button_SelectAll = New System.Windows.Forms.Button()
        Me.CheckedListBox_Identifiers = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CheckBox_HeaderData = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown_HeaderLine = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button_Cancel = New System.Windows.Forms.Button()
        Me.Button_Next = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Button_PreviousLines = New System.Windows.Forms.Button()
        Me.Button_NextLines = New System.Windows.Forms.Button()
        Me.GroupBox_Identifiers.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.NumericUpDown_HeaderLine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox_Identifiers
        '
        Me.GroupBox_Identifiers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox_Identifiers.Controls.Add(Me.Button_UnselectAll)
        Me.GroupBox_Identifiers.Controls.Add(Me.Button_SelectAll)
        Me.GroupBox_Identifiers.Controls.Add(Me.CheckedListBox_Identifiers)
        Me.GroupBox_Identifiers.Location = New System.Drawing.Point(9, 110)
        Me.GroupBox_Identifiers.Name = "GroupBox_Identifiers"
        Me.GroupBox_Identifiers.Size = New System.Drawing.Size(345, 195)
        Me.GroupBox_Identifiers.TabIndex = 10
        Me.GroupBox_Identifiers.TabStop = False
        Me.GroupBox_Identifiers.Text = "Available Identifiers:"
        '
        'Button_UnselectAll
        '
        Me.Button_UnselectAll.Location = New System.Drawing.Point(11, 60)
        Me.Button_UnselectAll.Name = "Button_UnselectAll"
        Me.Button_UnselectAll.Size = New System.Drawing.Size(86, 26)
        Me.Button_UnselectAll.TabIndex = 14
        Me.Button_UnselectAll.Text = "Unselect All"
        Me.Button_UnselectAll.UseVisualStyleBackColor = True
        '
        'Button_SelectAll
        '
        Me.Button_SelectAll.Location = New System.Drawing.Point(11, 28)
        Me.Button_SelectAll.Name = "Button_SelectAll"
        Me.Button_SelectAll.Size = New System.Drawing.Size(86, 26)
        Me.Button_SelectAll.TabIndex = 14
        Me.Button_SelectAll.Text = "Select All"
        Me.Button_SelectAll.UseVisualStyleBackColor = True
        '
        'CheckedListBox_Identifiers
        '
        Me.CheckedListBox_Identifiers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckedListBox_Identifiers.FormattingEnabled = True
        Me.CheckedListBox_Identifiers.Location = New System.Drawing.Point(113, 15)
        Me.CheckedListBox_Identifiers.Name = "CheckedListBox_Identifiers"
        Me.CheckedListBox_Identifiers.Size = New System.Drawing.Size(218, 169)
        Me.CheckedListBox_Identifiers.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBox_HeaderData)
        Me.GroupBox1.Controls.Add(Me.NumericUpDown_HeaderLine)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 48)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(342, 56)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Header Line"
        '
        'CheckBox_HeaderData
        '
        Me.CheckBox_HeaderData.AutoSize = True
        Me.CheckBox_HeaderData.Location = New System.Drawing.Point(174, 21)
        Me.CheckBox_HeaderData.Name = "CheckBox_HeaderData"
        Me.CheckBox_HeaderData.Size = New System.Drawing.Size(154, 17)
        Me.CheckBox_HeaderData.TabIndex = 9
        Me.CheckBox_HeaderData.Text = "Header Line Contains Data"
        Me.CheckBox_HeaderData.UseVisualStyleBackColor = True
        '
        'NumericUpDown_HeaderLine
        '
        Me.NumericUpDown_HeaderLine.Location = New System.Drawing.Point(80, 18)
        Me.NumericUpDown_HeaderLine.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown_HeaderLine.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_HeaderLine.Name = "NumericUpDown_HeaderLine"
        Me.NumericUpDown_HeaderLine.Size = New System.Drawing.Size(79, 20)
        Me.NumericUpDown_HeaderLine.TabIndex = 7
        Me.NumericUpDown_HeaderLine.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(5, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(78, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Header Line #:"
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_Cancel.Location = New System.Drawing.Point(20, 311)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(71, 26)
        Me.Button_Cancel.TabIndex = 12
        Me.Button_Cancel.Text = "Cancel"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'Button_Next
        '
        Me.Button_Next.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button_Next.Location = New System.Drawing.Point(269, 311)
        Me.Button_Next.Name = "Button_Next"
        Me.Button_Next.Size = New System.Drawing.Size(71, 26)
        Me.Button_Next.TabIndex = 12
        Me.Button_Next.Text = "Next >"
        Me.Button_Next.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(374, 12)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridView1.Size = New System.Drawing.Size(467, 325)
        Me.DataGridView1.TabIndex = 13
        '
        'Button_PreviousLines
        '
        Me.Button_PreviousLines.Enabled = False
        Me.Button_PreviousLines.Location = New System.Drawing.Point(35, 12)
        Me.Button_PreviousLines.Name = "Button_PreviousLines"
        Me.Button_PreviousLines.Size = New System.Drawing.Size(128, 23)
        Me.Button_PreviousLines.TabIndex = 10
        Me.Button_PreviousLines.Text = "< Read Previous Lines"
        Me.Button_PreviousLines.UseVisualStyleBackColor = True
        '
        'Button_NextLines
        '
        Me.Button_NextLines.Location = New System.Drawing.Point(169, 12)
        Me.Button_NextLines.Name = "Button_NextLines"
        Me.Button_NextLines.Size = New System.Drawing.Size(132, 23)
        Me.Button_NextLines.TabIndex = 10
        Me.Button_NextLines.Text = "Read More Lines>"
        Me.Button_NextLines.UseVisualStyleBackColor = True
        '
        'Form_ArrayImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(853, 349)
        Me.Controls.Add(Me.Button_NextLines)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Button_PreviousLines)
        Me.Controls.Add(Me.Button_Next)
        Me.Controls.Add(Me.Button_Cancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox_Identifiers)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_ArrayImport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import Array Results"
        Me.GroupBox_Identifiers.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.NumericUpDown_HeaderLine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox_Identifiers As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents NumericUpDown_HeaderLine As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_HeaderData As System.Windows.Forms.CheckBox
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents Button_Next As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Button_NextLines As System.Windows.Forms.Button
    Friend WithEvents Button_PreviousLines As System.Windows.Forms.Button
    Friend WithEvents Button_UnselectAll As System.Windows.Forms.Button
    Friend WithEvents Button_SelectAll As System.Windows.Forms.Button
    Friend WithEvents CheckedListBox_Identifiers As System.Windows.Forms.CheckedListBox
End Class
