Partial Class Form_Filter
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ComboBox_Filt_Orient As System.Windows.Forms.ComboBox
    Friend WithEvents CB_FiltRep As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Filt_Score As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Filt_WinCnt As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Filt_MaxSize As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Filt_MinSize As System.Windows.Forms.ComboBox
    Friend WithEvents CB_FiltSub As System.Windows.Forms.CheckBox
    Friend WithEvents CB_FiltMain As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Apply As System.Windows.Forms.Button
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox_Classes As System.Windows.Forms.GroupBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ComboBox_Filt_Orient = New System.Windows.Forms.ComboBox()
        Me.CB_FiltRep = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox_Filt_Score = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Filt_WinCnt = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Filt_MaxSize = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Filt_MinSize = New System.Windows.Forms.ComboBox()
        Me.CB_FiltSub = New System.Windows.Forms.CheckBox()
        Me.CB_FiltMain = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox_Classes = New System.Windows.Forms.GroupBox()
        Me.Button_Apply = New System.Windows.Forms.Button()
        Me.Button_Cancel = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox_Classes.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboBox_Filt_Orient
        '
        Me.ComboBox_Filt_Orient.ForeColor = System.Drawing.Color.Black
        Me.ComboBox_Filt_Orient.Items.AddRange(New Object() {"Direct", "Reverse", "Any"})
        Me.ComboBox_Filt_Orient.Location = New System.Drawing.Point(176, 64)
        Me.ComboBox_Filt_Orient.Name = "ComboBox_Filt_Orient"
        Me.ComboBox_Filt_Orient.Size = New System.Drawing.Size(72, 21)
        Me.ComboBox_Filt_Orient.TabIndex = 1
        '
        'CB_FiltRep
        '
        Me.CB_FiltRep.Location = New System.Drawing.Point(168, 24)
        Me.CB_FiltRep.Name = "CB_FiltRep"
        Me.CB_FiltRep.Size = New System.Drawing.Size(72, 16)
        Me.CB_FiltRep.TabIndex = 7
        Me.CB_FiltRep.Text = "Repeated"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 24)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Hairpin Score:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(24, 136)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 24)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Hairpin Size:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 184)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 24)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Window Count:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBox_Filt_Score
        '
        Me.ComboBox_Filt_Score.ForeColor = System.Drawing.Color.Black
        Me.ComboBox_Filt_Score.Items.AddRange(New Object() {"Any"})
        Me.ComboBox_Filt_Score.Location = New System.Drawing.Point(176, 96)
        Me.ComboBox_Filt_Score.Name = "ComboBox_Filt_Score"
        Me.ComboBox_Filt_Score.Size = New System.Drawing.Size(72, 21)
        Me.ComboBox_Filt_Score.TabIndex = 2
        '
        'ComboBox_Filt_WinCnt
        '
        Me.ComboBox_Filt_WinCnt.ForeColor = System.Drawing.Color.Black
        Me.ComboBox_Filt_WinCnt.Items.AddRange(New Object() {"Any"})
        Me.ComboBox_Filt_WinCnt.Location = New System.Drawing.Point(176, 184)
        Me.ComboBox_Filt_WinCnt.Name = "ComboBox_Filt_WinCnt"
        Me.ComboBox_Filt_WinCnt.Size = New System.Drawing.Size(72, 21)
        Me.ComboBox_Filt_WinCnt.TabIndex = 5
        '
        'ComboBox_Filt_MaxSize
        '
        Me.ComboBox_Filt_MaxSize.ForeColor = System.Drawing.Color.Black
        Me.ComboBox_Filt_MaxSize.Items.AddRange(New Object() {"Any"})
        Me.ComboBox_Filt_MaxSize.Location = New System.Drawing.Point(176, 152)
        Me.ComboBox_Filt_MaxSize.Name = "ComboBox_Filt_MaxSize"
        Me.ComboBox_Filt_MaxSize.Size = New System.Drawing.Size(72, 21)
        Me.ComboBox_Filt_MaxSize.TabIndex = 4
        '
        'ComboBox_Filt_MinSize
        '
        Me.ComboBox_Filt_MinSize.ForeColor = System.Drawing.Color.Black
        Me.ComboBox_Filt_MinSize.Items.AddRange(New Object() {"Any"})
        Me.ComboBox_Filt_MinSize.Location = New System.Drawing.Point(176, 128)
        Me.ComboBox_Filt_MinSize.Name = "ComboBox_Filt_MinSize"
        Me.ComboBox_Filt_MinSize.Size = New System.Drawing.Size(72, 21)
        Me.ComboBox_Filt_MinSize.TabIndex = 3
        '
        'CB_FiltSub
        '
        Me.CB_FiltSub.Location = New System.Drawing.Point(72, 24)
        Me.CB_FiltSub.Name = "CB_FiltSub"
        Me.CB_FiltSub.Size = New System.Drawing.Size(80, 16)
        Me.CB_FiltSub.TabIndex = 8
        Me.CB_FiltSub.Text = "Subsiduary"
        '
        'CB_FiltMain
        '
        Me.CB_FiltMain.Checked = True
        Me.CB_FiltMain.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB_FiltMain.Location = New System.Drawing.Point(8, 24)
        Me.CB_FiltMain.Name = "CB_FiltMain"
        Me.CB_FiltMain.Size = New System.Drawing.Size(48, 16)
        Me.CB_FiltMain.TabIndex = 6
        Me.CB_FiltMain.Text = "Main"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(24, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 24)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Orientation(s):"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(144, 152)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 24)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Max.:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox_Classes
        '
        Me.GroupBox_Classes.Controls.Add(Me.CB_FiltMain)
        Me.GroupBox_Classes.Controls.Add(Me.CB_FiltSub)
        Me.GroupBox_Classes.Controls.Add(Me.CB_FiltRep)
        Me.GroupBox_Classes.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox_Classes.Name = "GroupBox_Classes"
        Me.GroupBox_Classes.Size = New System.Drawing.Size(248, 48)
        Me.GroupBox_Classes.TabIndex = 10
        Me.GroupBox_Classes.TabStop = False
        Me.GroupBox_Classes.Text = "Hairpin Classes"
        '
        'Button_Apply
        '
        Me.Button_Apply.Location = New System.Drawing.Point(152, 224)
        Me.Button_Apply.Name = "Button_Apply"
        Me.Button_Apply.Size = New System.Drawing.Size(64, 24)
        Me.Button_Apply.TabIndex = 10
        Me.Button_Apply.Text = "Apply"
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Location = New System.Drawing.Point(64, 224)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(64, 24)
        Me.Button_Cancel.TabIndex = 9
        Me.Button_Cancel.Text = "Cancel"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(144, 128)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 24)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Min.:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(144, 96)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(32, 24)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Min.:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(144, 184)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 24)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Min.:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Form_Filter
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(266, 253)
        Me.Controls.Add(Me.Button_Apply)
        Me.Controls.Add(Me.GroupBox_Classes)
        Me.Controls.Add(Me.ComboBox_Filt_MaxSize)
        Me.Controls.Add(Me.ComboBox_Filt_MinSize)
        Me.Controls.Add(Me.ComboBox_Filt_Orient)
        Me.Controls.Add(Me.ComboBox_Filt_Score)
        Me.Controls.Add(Me.ComboBox_Filt_WinCnt)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button_Cancel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Form_Filter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Filter Settings"
        Me.GroupBox_Classes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
