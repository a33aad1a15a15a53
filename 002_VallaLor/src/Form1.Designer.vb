<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Panel_Struct = New System.Windows.Forms.Panel
        Me.CheckBox_Trim = New System.Windows.Forms.CheckBox
        Me.GroupBox_HairpinImage = New VallaLor.ChartContainerBox
        Me.PictureBox_HairpinImage = New System.Windows.Forms.PictureBox
        Me.Label_TrimSize = New System.Windows.Forms.Label
        Me.Splitter_V1 = New System.Windows.Forms.Splitter
        Me.Panel_Graph = New System.Windows.Forms.Panel
        Me.GB_RensaTraChartViewer = New VallaLor.ChartContainerBox
        Me.RensaTraChartViewer = New ChartDirector.WinChartViewer
        Me.PictureBox_PosIndicator = New System.Windows.Forms.PictureBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox_CopyInfo = New System.Windows.Forms.GroupBox
        Me.Button_SaveInfo = New System.Windows.Forms.Button
        Me.Button_CopyInfo = New System.Windows.Forms.Button
        Me.TextBox_HPInfo = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label_HPName = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label_HPStart = New System.Windows.Forms.Label
        Me.Label_HPSize = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label_HPSubCnt = New System.Windows.Forms.Label
        Me.Label_HPRepCnt = New System.Windows.Forms.Label
        Me.Label_HPEnd = New System.Windows.Forms.Label
        Me.Label_HPWinAbs = New System.Windows.Forms.Label
        Me.Label_HPWinRel = New System.Windows.Forms.Label
        Me.Label42 = New System.Windows.Forms.Label
        Me.Label_HPOrient = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label_HPScore = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label_HPRank = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button_FindSequence = New System.Windows.Forms.Button
        Me.ComboBox_Hairpins = New System.Windows.Forms.ComboBox
        Me.ComboBox_Sort = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label_HPCnt = New System.Windows.Forms.Label
        Me.Button_FindHairpin = New System.Windows.Forms.Button
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MI_Filters = New System.Windows.Forms.MenuItem
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MM_File = New System.Windows.Forms.MenuItem
        Me.MM_File_Open = New System.Windows.Forms.MenuItem
        Me.MM_File_Export = New System.Windows.Forms.MenuItem
        Me.MM_File_Info = New System.Windows.Forms.MenuItem
        Me.MM_File_Close = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MM_File_Quit = New System.Windows.Forms.MenuItem
        Me.MM_Edit = New System.Windows.Forms.MenuItem
        Me.MM_Edit_Filter = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MM_Tools = New System.Windows.Forms.MenuItem
        Me.MM_Tools_FindHairpin = New System.Windows.Forms.MenuItem
        Me.MM_Tools_FindSequence = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MM_Tools_MicroArray = New System.Windows.Forms.MenuItem
        Me.MM_Tools_MicroArrayDesign = New System.Windows.Forms.MenuItem
        Me.MM_Tools_MicroArrayAnalysis = New System.Windows.Forms.MenuItem
        Me.MM_Options = New System.Windows.Forms.MenuItem
        Me.MM_Options_PanelChart = New System.Windows.Forms.MenuItem
        Me.MM_Options_PanelHP = New System.Windows.Forms.MenuItem
        Me.MM_Options_AutoDraw = New System.Windows.Forms.MenuItem
        Me.MM_Help = New System.Windows.Forms.MenuItem
        Me.MM_Help_HelpFile = New System.Windows.Forms.MenuItem
        Me.MM_Help_About = New System.Windows.Forms.MenuItem
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel_Info = New System.Windows.Forms.Panel
        Me.Panel_Struct.SuspendLayout()
        Me.GroupBox_HairpinImage.SuspendLayout()
        CType(Me.PictureBox_HairpinImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Graph.SuspendLayout()
        Me.GB_RensaTraChartViewer.SuspendLayout()
        CType(Me.RensaTraChartViewer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_PosIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox_CopyInfo.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel_Info.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Struct
        '
        Me.Panel_Struct.Controls.Add(Me.CheckBox_Trim)
        Me.Panel_Struct.Controls.Add(Me.GroupBox_HairpinImage)
        Me.Panel_Struct.Controls.Add(Me.Label_TrimSize)
        Me.Panel_Struct.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel_Struct.Location = New System.Drawing.Point(744, 0)
        Me.Panel_Struct.Name = "Panel_Struct"
        Me.Panel_Struct.Size = New System.Drawing.Size(248, 550)
        Me.Panel_Struct.TabIndex = 1
        '
        'CheckBox_Trim
        '
        Me.CheckBox_Trim.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBox_Trim.Location = New System.Drawing.Point(48, 525)
        Me.CheckBox_Trim.Name = "CheckBox_Trim"
        Me.CheckBox_Trim.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox_Trim.TabIndex = 1
        Me.CheckBox_Trim.Text = "Trim Size"
        '
        'GroupBox_HairpinImage
        '
        Me.GroupBox_HairpinImage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox_HairpinImage.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox_HairpinImage.Controls.Add(Me.PictureBox_HairpinImage)
        Me.GroupBox_HairpinImage.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox_HairpinImage.Name = "GroupBox_HairpinImage"
        Me.GroupBox_HairpinImage.Size = New System.Drawing.Size(232, 509)
        Me.GroupBox_HairpinImage.TabIndex = 0
        Me.GroupBox_HairpinImage.TabStop = False
        '
        'PictureBox_HairpinImage
        '
        Me.PictureBox_HairpinImage.Location = New System.Drawing.Point(16, 24)
        Me.PictureBox_HairpinImage.Name = "PictureBox_HairpinImage"
        Me.PictureBox_HairpinImage.Size = New System.Drawing.Size(200, 216)
        Me.PictureBox_HairpinImage.TabIndex = 0
        Me.PictureBox_HairpinImage.TabStop = False
        '
        'Label_TrimSize
        '
        Me.Label_TrimSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_TrimSize.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_TrimSize.Location = New System.Drawing.Point(128, 525)
        Me.Label_TrimSize.Name = "Label_TrimSize"
        Me.Label_TrimSize.Size = New System.Drawing.Size(64, 16)
        Me.Label_TrimSize.TabIndex = 2
        Me.Label_TrimSize.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Splitter_V1
        '
        Me.Splitter_V1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Splitter_V1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter_V1.Location = New System.Drawing.Point(736, 0)
        Me.Splitter_V1.MinExtra = 736
        Me.Splitter_V1.Name = "Splitter_V1"
        Me.Splitter_V1.Size = New System.Drawing.Size(8, 550)
        Me.Splitter_V1.TabIndex = 2
        Me.Splitter_V1.TabStop = False
        '
        'Panel_Graph
        '
        Me.Panel_Graph.BackColor = System.Drawing.SystemColors.Control
        Me.Panel_Graph.Controls.Add(Me.GB_RensaTraChartViewer)
        Me.Panel_Graph.Controls.Add(Me.PictureBox_PosIndicator)
        Me.Panel_Graph.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Graph.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Graph.Name = "Panel_Graph"
        Me.Panel_Graph.Size = New System.Drawing.Size(736, 330)
        Me.Panel_Graph.TabIndex = 7
        '
        'GB_RensaTraChartViewer
        '
        Me.GB_RensaTraChartViewer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GB_RensaTraChartViewer.Controls.Add(Me.RensaTraChartViewer)
        Me.GB_RensaTraChartViewer.Location = New System.Drawing.Point(8, 8)
        Me.GB_RensaTraChartViewer.Name = "GB_RensaTraChartViewer"
        Me.GB_RensaTraChartViewer.Size = New System.Drawing.Size(718, 288)
        Me.GB_RensaTraChartViewer.TabIndex = 1
        Me.GB_RensaTraChartViewer.TabStop = False
        '
        'RensaTraChartViewer
        '
        Me.RensaTraChartViewer.Location = New System.Drawing.Point(8, 12)
        Me.RensaTraChartViewer.Name = "RensaTraChartViewer"
        Me.RensaTraChartViewer.Size = New System.Drawing.Size(300, 200)
        Me.RensaTraChartViewer.TabIndex = 0
        Me.RensaTraChartViewer.TabStop = False
        '
        'PictureBox_PosIndicator
        '
        Me.PictureBox_PosIndicator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox_PosIndicator.Location = New System.Drawing.Point(8, 304)
        Me.PictureBox_PosIndicator.Name = "PictureBox_PosIndicator"
        Me.PictureBox_PosIndicator.Size = New System.Drawing.Size(718, 16)
        Me.PictureBox_PosIndicator.TabIndex = 0
        Me.PictureBox_PosIndicator.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.GroupBox_CopyInfo)
        Me.GroupBox2.Controls.Add(Me.TextBox_HPInfo)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label_HPName)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label_HPStart)
        Me.GroupBox2.Controls.Add(Me.Label_HPSize)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label_HPSubCnt)
        Me.GroupBox2.Controls.Add(Me.Label_HPRepCnt)
        Me.GroupBox2.Controls.Add(Me.Label_HPEnd)
        Me.GroupBox2.Controls.Add(Me.Label_HPWinAbs)
        Me.GroupBox2.Controls.Add(Me.Label_HPWinRel)
        Me.GroupBox2.Controls.Add(Me.Label42)
        Me.GroupBox2.Controls.Add(Me.Label_HPOrient)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label_HPScore)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label_HPRank)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(720, 141)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Selected Hairpin:"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(347, 16)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 20
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'GroupBox_CopyInfo
        '
        Me.GroupBox_CopyInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox_CopyInfo.Controls.Add(Me.Button_SaveInfo)
        Me.GroupBox_CopyInfo.Controls.Add(Me.Button_CopyInfo)
        Me.GroupBox_CopyInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox_CopyInfo.Location = New System.Drawing.Point(640, 8)
        Me.GroupBox_CopyInfo.Name = "GroupBox_CopyInfo"
        Me.GroupBox_CopyInfo.Size = New System.Drawing.Size(72, 56)
        Me.GroupBox_CopyInfo.TabIndex = 19
        Me.GroupBox_CopyInfo.TabStop = False
        Me.GroupBox_CopyInfo.Text = "Copy Info to:"
        '
        'Button_SaveInfo
        '
        Me.Button_SaveInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_SaveInfo.Location = New System.Drawing.Point(8, 16)
        Me.Button_SaveInfo.Name = "Button_SaveInfo"
        Me.Button_SaveInfo.Size = New System.Drawing.Size(56, 16)
        Me.Button_SaveInfo.TabIndex = 18
        Me.Button_SaveInfo.Text = "File"
        '
        'Button_CopyInfo
        '
        Me.Button_CopyInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button_CopyInfo.Location = New System.Drawing.Point(8, 32)
        Me.Button_CopyInfo.Name = "Button_CopyInfo"
        Me.Button_CopyInfo.Size = New System.Drawing.Size(56, 16)
        Me.Button_CopyInfo.TabIndex = 18
        Me.Button_CopyInfo.Text = "Clipboard"
        '
        'TextBox_HPInfo
        '
        Me.TextBox_HPInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_HPInfo.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_HPInfo.Location = New System.Drawing.Point(8, 72)
        Me.TextBox_HPInfo.Multiline = True
        Me.TextBox_HPInfo.Name = "TextBox_HPInfo"
        Me.TextBox_HPInfo.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox_HPInfo.Size = New System.Drawing.Size(704, 61)
        Me.TextBox_HPInfo.TabIndex = 18
        Me.TextBox_HPInfo.WordWrap = False
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label9.Location = New System.Drawing.Point(528, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 16)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Rep-HPs:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_HPName
        '
        Me.Label_HPName.BackColor = System.Drawing.Color.White
        Me.Label_HPName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_HPName.Location = New System.Drawing.Point(80, 24)
        Me.Label_HPName.Name = "Label_HPName"
        Me.Label_HPName.Size = New System.Drawing.Size(56, 16)
        Me.Label_HPName.TabIndex = 15
        Me.Label_HPName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(32, 24)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(40, 16)
        Me.Label14.TabIndex = 17
        Me.Label14.Text = "Name:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_HPStart
        '
        Me.Label_HPStart.BackColor = System.Drawing.Color.White
        Me.Label_HPStart.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_HPStart.Location = New System.Drawing.Point(208, 48)
        Me.Label_HPStart.Name = "Label_HPStart"
        Me.Label_HPStart.Size = New System.Drawing.Size(56, 16)
        Me.Label_HPStart.TabIndex = 15
        Me.Label_HPStart.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label_HPSize
        '
        Me.Label_HPSize.BackColor = System.Drawing.Color.White
        Me.Label_HPSize.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_HPSize.Location = New System.Drawing.Point(368, 48)
        Me.Label_HPSize.Name = "Label_HPSize"
        Me.Label_HPSize.Size = New System.Drawing.Size(48, 16)
        Me.Label_HPSize.TabIndex = 15
        Me.Label_HPSize.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(152, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "Location:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(64, 16)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "Orientation:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label13.Location = New System.Drawing.Point(432, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(56, 16)
        Me.Label13.TabIndex = 17
        Me.Label13.Text = "Sub-HPs:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_HPSubCnt
        '
        Me.Label_HPSubCnt.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label_HPSubCnt.BackColor = System.Drawing.Color.White
        Me.Label_HPSubCnt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_HPSubCnt.Location = New System.Drawing.Point(488, 48)
        Me.Label_HPSubCnt.Name = "Label_HPSubCnt"
        Me.Label_HPSubCnt.Size = New System.Drawing.Size(40, 16)
        Me.Label_HPSubCnt.TabIndex = 15
        Me.Label_HPSubCnt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label_HPRepCnt
        '
        Me.Label_HPRepCnt.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label_HPRepCnt.BackColor = System.Drawing.Color.White
        Me.Label_HPRepCnt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_HPRepCnt.Location = New System.Drawing.Point(584, 48)
        Me.Label_HPRepCnt.Name = "Label_HPRepCnt"
        Me.Label_HPRepCnt.Size = New System.Drawing.Size(40, 16)
        Me.Label_HPRepCnt.TabIndex = 15
        Me.Label_HPRepCnt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label_HPEnd
        '
        Me.Label_HPEnd.BackColor = System.Drawing.Color.White
        Me.Label_HPEnd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_HPEnd.Location = New System.Drawing.Point(280, 48)
        Me.Label_HPEnd.Name = "Label_HPEnd"
        Me.Label_HPEnd.Size = New System.Drawing.Size(56, 16)
        Me.Label_HPEnd.TabIndex = 15
        Me.Label_HPEnd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label_HPWinAbs
        '
        Me.Label_HPWinAbs.BackColor = System.Drawing.Color.White
        Me.Label_HPWinAbs.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_HPWinAbs.Location = New System.Drawing.Point(208, 24)
        Me.Label_HPWinAbs.Name = "Label_HPWinAbs"
        Me.Label_HPWinAbs.Size = New System.Drawing.Size(56, 16)
        Me.Label_HPWinAbs.TabIndex = 15
        Me.Label_HPWinAbs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label_HPWinRel
        '
        Me.Label_HPWinRel.BackColor = System.Drawing.Color.White
        Me.Label_HPWinRel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_HPWinRel.Location = New System.Drawing.Point(280, 24)
        Me.Label_HPWinRel.Name = "Label_HPWinRel"
        Me.Label_HPWinRel.Size = New System.Drawing.Size(56, 16)
        Me.Label_HPWinRel.TabIndex = 15
        Me.Label_HPWinRel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(144, 24)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(64, 16)
        Me.Label42.TabIndex = 17
        Me.Label42.Text = "Wind. Cnt.:"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_HPOrient
        '
        Me.Label_HPOrient.BackColor = System.Drawing.Color.White
        Me.Label_HPOrient.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_HPOrient.Location = New System.Drawing.Point(80, 48)
        Me.Label_HPOrient.Name = "Label_HPOrient"
        Me.Label_HPOrient.Size = New System.Drawing.Size(56, 16)
        Me.Label_HPOrient.TabIndex = 15
        Me.Label_HPOrient.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(328, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 16)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Size:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label6.Location = New System.Drawing.Point(448, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 16)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Score:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_HPScore
        '
        Me.Label_HPScore.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label_HPScore.BackColor = System.Drawing.Color.White
        Me.Label_HPScore.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_HPScore.Location = New System.Drawing.Point(488, 16)
        Me.Label_HPScore.Name = "Label_HPScore"
        Me.Label_HPScore.Size = New System.Drawing.Size(40, 16)
        Me.Label_HPScore.TabIndex = 15
        Me.Label_HPScore.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label4.Location = New System.Drawing.Point(544, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 16)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Rank:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_HPRank
        '
        Me.Label_HPRank.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label_HPRank.BackColor = System.Drawing.Color.White
        Me.Label_HPRank.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_HPRank.Location = New System.Drawing.Point(584, 16)
        Me.Label_HPRank.Name = "Label_HPRank"
        Me.Label_HPRank.Size = New System.Drawing.Size(40, 16)
        Me.Label_HPRank.TabIndex = 15
        Me.Label_HPRank.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(208, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Abs.:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(280, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Rel.:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(264, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(16, 16)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "/"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(264, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(16, 16)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "-"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Button_FindSequence)
        Me.GroupBox1.Controls.Add(Me.ComboBox_Hairpins)
        Me.GroupBox1.Controls.Add(Me.ComboBox_Sort)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label_HPCnt)
        Me.GroupBox1.Controls.Add(Me.Button_FindHairpin)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(720, 48)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Filtered Hairpins:"
        '
        'Button_FindSequence
        '
        Me.Button_FindSequence.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_FindSequence.Location = New System.Drawing.Point(608, 16)
        Me.Button_FindSequence.Name = "Button_FindSequence"
        Me.Button_FindSequence.Size = New System.Drawing.Size(96, 24)
        Me.Button_FindSequence.TabIndex = 18
        Me.Button_FindSequence.Text = "Find Sequence.."
        '
        'ComboBox_Hairpins
        '
        Me.ComboBox_Hairpins.Location = New System.Drawing.Point(8, 18)
        Me.ComboBox_Hairpins.Name = "ComboBox_Hairpins"
        Me.ComboBox_Hairpins.Size = New System.Drawing.Size(160, 21)
        Me.ComboBox_Hairpins.TabIndex = 3
        '
        'ComboBox_Sort
        '
        Me.ComboBox_Sort.Items.AddRange(New Object() {"Score", "Name"})
        Me.ComboBox_Sort.Location = New System.Drawing.Point(392, 18)
        Me.ComboBox_Sort.Name = "ComboBox_Sort"
        Me.ComboBox_Sort.Size = New System.Drawing.Size(64, 21)
        Me.ComboBox_Sort.TabIndex = 3
        Me.ComboBox_Sort.Text = "Name"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(344, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 24)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Sort by:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_HPCnt
        '
        Me.Label_HPCnt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_HPCnt.Location = New System.Drawing.Point(176, 20)
        Me.Label_HPCnt.Name = "Label_HPCnt"
        Me.Label_HPCnt.Size = New System.Drawing.Size(160, 16)
        Me.Label_HPCnt.TabIndex = 8
        Me.Label_HPCnt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button_FindHairpin
        '
        Me.Button_FindHairpin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_FindHairpin.Location = New System.Drawing.Point(506, 16)
        Me.Button_FindHairpin.Name = "Button_FindHairpin"
        Me.Button_FindHairpin.Size = New System.Drawing.Size(96, 24)
        Me.Button_FindHairpin.TabIndex = 6
        Me.Button_FindHairpin.Text = "Find Hairpin.."
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MI_Filters})
        '
        'MI_Filters
        '
        Me.MI_Filters.Index = 0
        Me.MI_Filters.Text = "Filters.."
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MM_File, Me.MM_Edit, Me.MM_Tools, Me.MM_Options, Me.MM_Help})
        '
        'MM_File
        '
        Me.MM_File.Index = 0
        Me.MM_File.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MM_File_Open, Me.MM_File_Export, Me.MM_File_Info, Me.MM_File_Close, Me.MenuItem2, Me.MM_File_Quit})
        Me.MM_File.Text = "File"
        '
        'MM_File_Open
        '
        Me.MM_File_Open.Index = 0
        Me.MM_File_Open.Text = "Open..."
        '
        'MM_File_Export
        '
        Me.MM_File_Export.Index = 1
        Me.MM_File_Export.Text = "Export..."
        '
        'MM_File_Info
        '
        Me.MM_File_Info.Index = 2
        Me.MM_File_Info.Text = "Info..."
        '
        'MM_File_Close
        '
        Me.MM_File_Close.Index = 3
        Me.MM_File_Close.Text = "Close"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 4
        Me.MenuItem2.Text = "-"
        '
        'MM_File_Quit
        '
        Me.MM_File_Quit.Index = 5
        Me.MM_File_Quit.Text = "Exit"
        '
        'MM_Edit
        '
        Me.MM_Edit.Index = 1
        Me.MM_Edit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MM_Edit_Filter, Me.MenuItem1})
        Me.MM_Edit.Text = "Edit"
        '
        'MM_Edit_Filter
        '
        Me.MM_Edit_Filter.Index = 0
        Me.MM_Edit_Filter.Text = "Filter..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "Stringency..."
        '
        'MM_Tools
        '
        Me.MM_Tools.Index = 2
        Me.MM_Tools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MM_Tools_FindHairpin, Me.MM_Tools_FindSequence, Me.MenuItem3, Me.MM_Tools_MicroArray})
        Me.MM_Tools.Text = "Tools"
        '
        'MM_Tools_FindHairpin
        '
        Me.MM_Tools_FindHairpin.Index = 0
        Me.MM_Tools_FindHairpin.Text = "Find Hairpin..."
        '
        'MM_Tools_FindSequence
        '
        Me.MM_Tools_FindSequence.Index = 1
        Me.MM_Tools_FindSequence.Text = "Find Sequence..."
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "-"
        '
        'MM_Tools_MicroArray
        '
        Me.MM_Tools_MicroArray.Index = 3
        Me.MM_Tools_MicroArray.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MM_Tools_MicroArrayDesign, Me.MM_Tools_MicroArrayAnalysis})
        Me.MM_Tools_MicroArray.Text = "Microarrays"
        '
        'MM_Tools_MicroArrayDesign
        '
        Me.MM_Tools_MicroArrayDesign.Index = 0
        Me.MM_Tools_MicroArrayDesign.Text = "Microarray Design..."
        '
        'MM_Tools_MicroArrayAnalysis
        '
        Me.MM_Tools_MicroArrayAnalysis.Index = 1
        Me.MM_Tools_MicroArrayAnalysis.Text = "Microarray Analysis..."
        '
        'MM_Options
        '
        Me.MM_Options.Index = 3
        Me.MM_Options.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MM_Options_PanelChart, Me.MM_Options_PanelHP, Me.MM_Options_AutoDraw})
        Me.MM_Options.Text = "Options"
        '
        'MM_Options_PanelChart
        '
        Me.MM_Options_PanelChart.Checked = True
        Me.MM_Options_PanelChart.Index = 0
        Me.MM_Options_PanelChart.Text = "Show Chart"
        '
        'MM_Options_PanelHP
        '
        Me.MM_Options_PanelHP.Checked = True
        Me.MM_Options_PanelHP.Index = 1
        Me.MM_Options_PanelHP.Text = "Show Hairpin Structures"
        '
        'MM_Options_AutoDraw
        '
        Me.MM_Options_AutoDraw.Checked = True
        Me.MM_Options_AutoDraw.Index = 2
        Me.MM_Options_AutoDraw.Text = "AutoDraw Structures"
        '
        'MM_Help
        '
        Me.MM_Help.Index = 4
        Me.MM_Help.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MM_Help_HelpFile, Me.MM_Help_About})
        Me.MM_Help.Text = "Help"
        '
        'MM_Help_HelpFile
        '
        Me.MM_Help_HelpFile.Index = 0
        Me.MM_Help_HelpFile.Text = "Show Help File"
        '
        'MM_Help_About
        '
        Me.MM_Help_About.Index = 1
        Me.MM_Help_About.Text = "About"
        '
        'Splitter1
        '
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Splitter1.Cursor = System.Windows.Forms.Cursors.HSplit
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 330)
        Me.Splitter1.MinExtra = 225
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(736, 6)
        Me.Splitter1.TabIndex = 8
        Me.Splitter1.TabStop = False
        '
        'Panel_Info
        '
        Me.Panel_Info.AutoScroll = True
        Me.Panel_Info.BackColor = System.Drawing.SystemColors.Control
        Me.Panel_Info.Controls.Add(Me.GroupBox1)
        Me.Panel_Info.Controls.Add(Me.GroupBox2)
        Me.Panel_Info.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Info.Location = New System.Drawing.Point(0, 336)
        Me.Panel_Info.Name = "Panel_Info"
        Me.Panel_Info.Size = New System.Drawing.Size(736, 214)
        Me.Panel_Info.TabIndex = 9
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(992, 550)
        Me.Controls.Add(Me.Panel_Info)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel_Graph)
        Me.Controls.Add(Me.Splitter_V1)
        Me.Controls.Add(Me.Panel_Struct)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimumSize = New System.Drawing.Size(976, 588)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VallaLor"
        Me.Panel_Struct.ResumeLayout(False)
        Me.GroupBox_HairpinImage.ResumeLayout(False)
        CType(Me.PictureBox_HairpinImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Graph.ResumeLayout(False)
        Me.GB_RensaTraChartViewer.ResumeLayout(False)
        CType(Me.RensaTraChartViewer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_PosIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox_CopyInfo.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel_Info.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel_Struct As System.Windows.Forms.Panel
    Friend WithEvents Splitter_V1 As System.Windows.Forms.Splitter
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MI_Filters As System.Windows.Forms.MenuItem
    Friend WithEvents Panel_Graph As System.Windows.Forms.Panel
    Friend WithEvents Label_HPCnt As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Hairpins As System.Windows.Forms.ComboBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MM_File As System.Windows.Forms.MenuItem
    Friend WithEvents MM_File_Open As System.Windows.Forms.MenuItem
    Friend WithEvents MM_Edit As System.Windows.Forms.MenuItem
    Friend WithEvents MM_Edit_Filter As System.Windows.Forms.MenuItem
    Friend WithEvents MM_File_Export As System.Windows.Forms.MenuItem
    Friend WithEvents MM_File_Close As System.Windows.Forms.MenuItem
    Friend WithEvents MM_File_Quit As System.Windows.Forms.MenuItem
    Friend WithEvents GroupBox_HairpinImage As VallaLor.ChartContainerBox
    Friend WithEvents PictureBox_HairpinImage As System.Windows.Forms.PictureBox
    Friend WithEvents Label_HPStart As System.Windows.Forms.Label
    Friend WithEvents Label_HPSize As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label_HPSubCnt As System.Windows.Forms.Label
    Friend WithEvents Label_HPRepCnt As System.Windows.Forms.Label
    Friend WithEvents Label_HPEnd As System.Windows.Forms.Label
    Friend WithEvents Label_HPWinAbs As System.Windows.Forms.Label
    Friend WithEvents Label_HPWinRel As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label_HPOrient As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Sort As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label_HPRank As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label_HPName As System.Windows.Forms.Label
    Friend WithEvents Label_HPScore As System.Windows.Forms.Label
    Friend WithEvents MM_Tools As System.Windows.Forms.MenuItem
    Friend WithEvents CheckBox_Trim As System.Windows.Forms.CheckBox
    Friend WithEvents Label_TrimSize As System.Windows.Forms.Label
    Friend WithEvents Button_FindHairpin As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RensaTraChartViewer As ChartDirector.WinChartViewer
    Friend WithEvents GB_RensaTraChartViewer As VallaLor.ChartContainerBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox_PosIndicator As System.Windows.Forms.PictureBox
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox_HPInfo As System.Windows.Forms.TextBox
    Friend WithEvents Panel_Info As System.Windows.Forms.Panel
    Friend WithEvents MM_Options_PanelChart As System.Windows.Forms.MenuItem
    Friend WithEvents Button_SaveInfo As System.Windows.Forms.Button
    Friend WithEvents Button_CopyInfo As System.Windows.Forms.Button
    Friend WithEvents GroupBox_CopyInfo As System.Windows.Forms.GroupBox
    Friend WithEvents MM_File_Info As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MM_Help As System.Windows.Forms.MenuItem
    Friend WithEvents MM_Help_HelpFile As System.Windows.Forms.MenuItem
    Friend WithEvents MM_Help_About As System.Windows.Forms.MenuItem
    Friend WithEvents MM_Tools_MicroArray As System.Windows.Forms.MenuItem
    Friend WithEvents MM_Tools_MicroArrayDesign As System.Windows.Forms.MenuItem
    Friend WithEvents MM_Tools_MicroArrayAnalysis As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents Button_FindSequence As System.Windows.Forms.Button
    Friend WithEvents MM_Options As System.Windows.Forms.MenuItem
    Friend WithEvents MM_Options_PanelHP As System.Windows.Forms.MenuItem
    Friend WithEvents MM_Options_AutoDraw As System.Windows.Forms.MenuItem
    Friend WithEvents MM_Tools_FindHairpin As System.Windows.Forms.MenuItem
    Friend WithEvents MM_Tools_FindSequence As System.Windows.Forms.MenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem

End Class
