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
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents OutpFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents Config As System.Windows.Forms.ColumnHeader
    Friend WithEvents Orient As System.Windows.Forms.ColumnHeader
    Friend WithEvents Status As System.Windows.Forms.ColumnHeader
    Friend WithEvents InpFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents WindSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents StepSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents MinHPLen As System.Windows.Forms.ColumnHeader
    Friend WithEvents MaxHPLen As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button_AddFile As System.Windows.Forms.Button
    Friend WithEvents Button_DelFIle As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FiNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents InpFilePath As System.Windows.Forms.ColumnHeader
    Friend WithEvents OutpFilePath As System.Windows.Forms.ColumnHeader
    Friend WithEvents CMI_Del As System.Windows.Forms.MenuItem
    Friend WithEvents CMI_Edit As System.Windows.Forms.MenuItem
    Friend WithEvents FMI_AddFile As System.Windows.Forms.MenuItem
    Friend WithEvents FMI_EditFile As System.Windows.Forms.MenuItem
    Friend WithEvents FMI_DeleteFile As System.Windows.Forms.MenuItem
    Friend WithEvents FMI_SaveList As System.Windows.Forms.MenuItem
    Friend WithEvents FMI_LoadList As System.Windows.Forms.MenuItem
    Friend WithEvents CB_MoveFileUp As System.Windows.Forms.Button
    Friend WithEvents Button_Go As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents FMI_Exit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents CB_ClearList As System.Windows.Forms.Button
    Friend WithEvents Button_EditFile As System.Windows.Forms.Button
    Friend WithEvents TextBox_Prog As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents CMI_SelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents Label_CurrTask As System.Windows.Forms.Label
    Friend WithEvents Button_Abort As System.Windows.Forms.Button
    Friend WithEvents ProgressBar_Task As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CB_MoveFileDown As System.Windows.Forms.Button
    Friend WithEvents CMI_MoveUp As System.Windows.Forms.MenuItem
    Friend WithEvents CMI_MoveDown As System.Windows.Forms.MenuItem
    Friend WithEvents FMEdit As System.Windows.Forms.MenuItem
    Friend WithEvents FMEdit_Settings As System.Windows.Forms.MenuItem
    Friend WithEvents SaveLogFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileListDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileListDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Private WithEvents FMFile As System.Windows.Forms.MenuItem
    Friend WithEvents Label_ETF_h As System.Windows.Forms.Label
    Friend WithEvents Label_ETT_h As System.Windows.Forms.Label
    Friend WithEvents Label_ETT_m As System.Windows.Forms.Label
    Friend WithEvents Label_ETF_s As System.Windows.Forms.Label
    Friend WithEvents Label_ETT_s As System.Windows.Forms.Label
    Friend WithEvents Label_ETF_m As System.Windows.Forms.Label
    Friend WithEvents Label_FileProgress As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label_RTF_h As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label_RTT_h As System.Windows.Forms.Label
    Friend WithEvents Label_RTT_m As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label_RTF_s As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label_RTT_s As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label_RTF_m As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label_ETA As System.Windows.Forms.Label
    Friend WithEvents Label_TotalProgress As System.Windows.Forms.Label
    Friend WithEvents ProgressBar_Total As System.Windows.Forms.ProgressBar
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Timer_Monitor As System.Windows.Forms.Timer
    Friend WithEvents Timer_Move As System.Windows.Forms.Timer
    Friend WithEvents CMI_MoveTop As System.Windows.Forms.MenuItem
    Friend WithEvents CMI_MoveBottom As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenu_Log As System.Windows.Forms.ContextMenu
    Friend WithEvents CTLog_Clear As System.Windows.Forms.MenuItem
    Friend WithEvents CTLog_SelAll As System.Windows.Forms.MenuItem
    Friend WithEvents CTLog_Save As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents CTLog_Find As System.Windows.Forms.MenuItem
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents FMHelp As System.Windows.Forms.MenuItem
    Friend WithEvents FMHelp_HelpFile As System.Windows.Forms.MenuItem
    Friend WithEvents FMHelp_About As System.Windows.Forms.MenuItem
    Friend WithEvents MinScore As System.Windows.Forms.ColumnHeader
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.FiNo = New System.Windows.Forms.ColumnHeader
        Me.Status = New System.Windows.Forms.ColumnHeader
        Me.InpFile = New System.Windows.Forms.ColumnHeader
        Me.OutpFile = New System.Windows.Forms.ColumnHeader
        Me.InpFilePath = New System.Windows.Forms.ColumnHeader
        Me.OutpFilePath = New System.Windows.Forms.ColumnHeader
        Me.Config = New System.Windows.Forms.ColumnHeader
        Me.Orient = New System.Windows.Forms.ColumnHeader
        Me.WindSize = New System.Windows.Forms.ColumnHeader
        Me.StepSize = New System.Windows.Forms.ColumnHeader
        Me.MinHPLen = New System.Windows.Forms.ColumnHeader
        Me.MaxHPLen = New System.Windows.Forms.ColumnHeader
        Me.MinScore = New System.Windows.Forms.ColumnHeader
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.CMI_Edit = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.CMI_Del = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.CMI_MoveUp = New System.Windows.Forms.MenuItem
        Me.CMI_MoveDown = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.CMI_MoveTop = New System.Windows.Forms.MenuItem
        Me.CMI_MoveBottom = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.CMI_SelectAll = New System.Windows.Forms.MenuItem
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.FMFile = New System.Windows.Forms.MenuItem
        Me.FMI_AddFile = New System.Windows.Forms.MenuItem
        Me.FMI_EditFile = New System.Windows.Forms.MenuItem
        Me.FMI_DeleteFile = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.FMI_SaveList = New System.Windows.Forms.MenuItem
        Me.FMI_LoadList = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.FMI_Exit = New System.Windows.Forms.MenuItem
        Me.FMEdit = New System.Windows.Forms.MenuItem
        Me.FMEdit_Settings = New System.Windows.Forms.MenuItem
        Me.FMHelp = New System.Windows.Forms.MenuItem
        Me.FMHelp_HelpFile = New System.Windows.Forms.MenuItem
        Me.FMHelp_About = New System.Windows.Forms.MenuItem
        Me.Button_AddFile = New System.Windows.Forms.Button
        Me.Button_DelFIle = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.CB_MoveFileUp = New System.Windows.Forms.Button
        Me.Button_Go = New System.Windows.Forms.Button
        Me.CB_MoveFileDown = New System.Windows.Forms.Button
        Me.TextBox_Prog = New System.Windows.Forms.TextBox
        Me.ContextMenu_Log = New System.Windows.Forms.ContextMenu
        Me.CTLog_Clear = New System.Windows.Forms.MenuItem
        Me.CTLog_SelAll = New System.Windows.Forms.MenuItem
        Me.CTLog_Save = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.CTLog_Find = New System.Windows.Forms.MenuItem
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label_ETF_h = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label_ETT_h = New System.Windows.Forms.Label
        Me.Label_ETT_m = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label_ETF_s = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label_ETT_s = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label_ETF_m = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label_CurrTask = New System.Windows.Forms.Label
        Me.ProgressBar_Task = New System.Windows.Forms.ProgressBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label_FileProgress = New System.Windows.Forms.Label
        Me.Button_Abort = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label_RTF_h = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label_RTT_h = New System.Windows.Forms.Label
        Me.Label_RTT_m = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label_RTF_s = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label_RTT_s = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label_RTF_m = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.ProgressBar_Total = New System.Windows.Forms.ProgressBar
        Me.Label_TotalProgress = New System.Windows.Forms.Label
        Me.Label_ETA = New System.Windows.Forms.Label
        Me.Button_EditFile = New System.Windows.Forms.Button
        Me.CB_ClearList = New System.Windows.Forms.Button
        Me.SaveLogFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileListDialog = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileListDialog = New System.Windows.Forms.SaveFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.Timer_Monitor = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Move = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.AllowColumnReorder = True
        Me.ListView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FiNo, Me.Status, Me.InpFile, Me.OutpFile, Me.InpFilePath, Me.OutpFilePath, Me.Config, Me.Orient, Me.WindSize, Me.StepSize, Me.MinHPLen, Me.MaxHPLen, Me.MinScore})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(16, 8)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(912, 160)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'FiNo
        '
        Me.FiNo.Text = "#"
        Me.FiNo.Width = 25
        '
        'Status
        '
        Me.Status.Text = "Status"
        Me.Status.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Status.Width = 44
        '
        'InpFile
        '
        Me.InpFile.Text = "Input File"
        Me.InpFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.InpFile.Width = 118
        '
        'OutpFile
        '
        Me.OutpFile.Text = "Output File"
        Me.OutpFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.OutpFile.Width = 113
        '
        'InpFilePath
        '
        Me.InpFilePath.Text = "Input Path"
        Me.InpFilePath.Width = 44
        '
        'OutpFilePath
        '
        Me.OutpFilePath.Text = "Output Path"
        Me.OutpFilePath.Width = 47
        '
        'Config
        '
        Me.Config.Text = "Conformation"
        Me.Config.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Config.Width = 76
        '
        'Orient
        '
        Me.Orient.Text = "Orientation"
        Me.Orient.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Orient.Width = 63
        '
        'WindSize
        '
        Me.WindSize.Text = "Window Size"
        Me.WindSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.WindSize.Width = 75
        '
        'StepSize
        '
        Me.StepSize.Text = "Step Size"
        Me.StepSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.StepSize.Width = 57
        '
        'MinHPLen
        '
        Me.MinHPLen.Text = "Min. HP Size"
        Me.MinHPLen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinHPLen.Width = 77
        '
        'MaxHPLen
        '
        Me.MaxHPLen.Text = "Max. HP Size"
        Me.MaxHPLen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaxHPLen.Width = 86
        '
        'MinScore
        '
        Me.MinScore.Text = "Min. HP Score"
        Me.MinScore.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MinScore.Width = 82
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CMI_Edit, Me.MenuItem1, Me.CMI_Del, Me.MenuItem3, Me.CMI_MoveUp, Me.CMI_MoveDown, Me.MenuItem6, Me.CMI_MoveTop, Me.CMI_MoveBottom, Me.MenuItem5, Me.CMI_SelectAll})
        '
        'CMI_Edit
        '
        Me.CMI_Edit.Index = 0
        Me.CMI_Edit.Text = "Edit File(s)"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'CMI_Del
        '
        Me.CMI_Del.Index = 2
        Me.CMI_Del.Text = "Delete File(s)"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 3
        Me.MenuItem3.Text = "-"
        '
        'CMI_MoveUp
        '
        Me.CMI_MoveUp.Index = 4
        Me.CMI_MoveUp.Text = "Move Up"
        '
        'CMI_MoveDown
        '
        Me.CMI_MoveDown.Index = 5
        Me.CMI_MoveDown.Text = "Move Down"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 6
        Me.MenuItem6.Text = "-"
        '
        'CMI_MoveTop
        '
        Me.CMI_MoveTop.Index = 7
        Me.CMI_MoveTop.Text = "Move to Top"
        '
        'CMI_MoveBottom
        '
        Me.CMI_MoveBottom.Index = 8
        Me.CMI_MoveBottom.Text = "Move to Bottom"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 9
        Me.MenuItem5.Text = "-"
        '
        'CMI_SelectAll
        '
        Me.CMI_SelectAll.Index = 10
        Me.CMI_SelectAll.Text = "Select All"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FMFile, Me.FMEdit, Me.FMHelp})
        '
        'FMFile
        '
        Me.FMFile.Index = 0
        Me.FMFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FMI_AddFile, Me.FMI_EditFile, Me.FMI_DeleteFile, Me.MenuItem2, Me.FMI_SaveList, Me.FMI_LoadList, Me.MenuItem4, Me.FMI_Exit})
        Me.FMFile.Text = "&File"
        '
        'FMI_AddFile
        '
        Me.FMI_AddFile.Index = 0
        Me.FMI_AddFile.Text = "&Add File..."
        '
        'FMI_EditFile
        '
        Me.FMI_EditFile.Index = 1
        Me.FMI_EditFile.Text = "&Edit File"
        '
        'FMI_DeleteFile
        '
        Me.FMI_DeleteFile.Index = 2
        Me.FMI_DeleteFile.Text = "&Delete File"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 3
        Me.MenuItem2.Text = "-"
        '
        'FMI_SaveList
        '
        Me.FMI_SaveList.Index = 4
        Me.FMI_SaveList.Text = "&Save List..."
        '
        'FMI_LoadList
        '
        Me.FMI_LoadList.Index = 5
        Me.FMI_LoadList.Text = "&Open List..."
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 6
        Me.MenuItem4.Text = "-"
        '
        'FMI_Exit
        '
        Me.FMI_Exit.Index = 7
        Me.FMI_Exit.Text = "E&xit"
        '
        'FMEdit
        '
        Me.FMEdit.Index = 1
        Me.FMEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FMEdit_Settings})
        Me.FMEdit.Text = "&Edit"
        '
        'FMEdit_Settings
        '
        Me.FMEdit_Settings.Index = 0
        Me.FMEdit_Settings.Text = "S&ettings..."
        '
        'FMHelp
        '
        Me.FMHelp.Index = 2
        Me.FMHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FMHelp_HelpFile, Me.FMHelp_About})
        Me.FMHelp.Text = "Help"
        '
        'FMHelp_HelpFile
        '
        Me.FMHelp_HelpFile.Index = 0
        Me.FMHelp_HelpFile.Text = "Show Help File..."
        '
        'FMHelp_About
        '
        Me.FMHelp_About.Index = 1
        Me.FMHelp_About.Text = "About..."
        '
        'Button_AddFile
        '
        Me.Button_AddFile.Location = New System.Drawing.Point(24, 176)
        Me.Button_AddFile.Name = "Button_AddFile"
        Me.Button_AddFile.Size = New System.Drawing.Size(72, 24)
        Me.Button_AddFile.TabIndex = 1
        Me.Button_AddFile.Text = "Add File"
        '
        'Button_DelFIle
        '
        Me.Button_DelFIle.Location = New System.Drawing.Point(184, 176)
        Me.Button_DelFIle.Name = "Button_DelFIle"
        Me.Button_DelFIle.Size = New System.Drawing.Size(72, 24)
        Me.Button_DelFIle.TabIndex = 1
        Me.Button_DelFIle.Text = "Delete File"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = resources.GetString("OpenFileDialog1.Filter")
        Me.OpenFileDialog1.Multiselect = True
        '
        'CB_MoveFileUp
        '
        Me.CB_MoveFileUp.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CB_MoveFileUp.Location = New System.Drawing.Point(492, 176)
        Me.CB_MoveFileUp.Name = "CB_MoveFileUp"
        Me.CB_MoveFileUp.Size = New System.Drawing.Size(56, 24)
        Me.CB_MoveFileUp.TabIndex = 3
        Me.CB_MoveFileUp.Text = "Up"
        '
        'Button_Go
        '
        Me.Button_Go.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Go.Location = New System.Drawing.Point(672, 240)
        Me.Button_Go.Name = "Button_Go"
        Me.Button_Go.Size = New System.Drawing.Size(64, 32)
        Me.Button_Go.TabIndex = 4
        Me.Button_Go.Text = "Go"
        '
        'CB_MoveFileDown
        '
        Me.CB_MoveFileDown.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CB_MoveFileDown.Location = New System.Drawing.Point(556, 176)
        Me.CB_MoveFileDown.Name = "CB_MoveFileDown"
        Me.CB_MoveFileDown.Size = New System.Drawing.Size(56, 24)
        Me.CB_MoveFileDown.TabIndex = 3
        Me.CB_MoveFileDown.Text = "Down"
        '
        'TextBox_Prog
        '
        Me.TextBox_Prog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_Prog.ContextMenu = Me.ContextMenu_Log
        Me.TextBox_Prog.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_Prog.Location = New System.Drawing.Point(16, 56)
        Me.TextBox_Prog.Multiline = True
        Me.TextBox_Prog.Name = "TextBox_Prog"
        Me.TextBox_Prog.ReadOnly = True
        Me.TextBox_Prog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox_Prog.Size = New System.Drawing.Size(896, 168)
        Me.TextBox_Prog.TabIndex = 5
        Me.TextBox_Prog.WordWrap = False
        '
        'ContextMenu_Log
        '
        Me.ContextMenu_Log.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CTLog_Clear, Me.CTLog_SelAll, Me.CTLog_Save, Me.MenuItem10, Me.CTLog_Find})
        '
        'CTLog_Clear
        '
        Me.CTLog_Clear.Index = 0
        Me.CTLog_Clear.Text = "Clear Log"
        '
        'CTLog_SelAll
        '
        Me.CTLog_SelAll.Index = 1
        Me.CTLog_SelAll.Text = "Select All"
        '
        'CTLog_Save
        '
        Me.CTLog_Save.Index = 2
        Me.CTLog_Save.Text = "Save Log"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 3
        Me.MenuItem10.Text = "-"
        '
        'CTLog_Find
        '
        Me.CTLog_Find.Index = 4
        Me.CTLog_Find.Text = "Find.."
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.TextBox_Prog)
        Me.GroupBox1.Controls.Add(Me.Button_Go)
        Me.GroupBox1.Controls.Add(Me.Button_Abort)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.Label24)
        Me.GroupBox1.Controls.Add(Me.Label25)
        Me.GroupBox1.Controls.Add(Me.ProgressBar_Total)
        Me.GroupBox1.Controls.Add(Me.Label_TotalProgress)
        Me.GroupBox1.Controls.Add(Me.Label_ETA)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 224)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(920, 320)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.Label_ETF_h)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.Label19)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.Label_ETT_h)
        Me.GroupBox4.Controls.Add(Me.Label_ETT_m)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Label_ETF_s)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Controls.Add(Me.Label_ETT_s)
        Me.GroupBox4.Controls.Add(Me.Label21)
        Me.GroupBox4.Controls.Add(Me.Label22)
        Me.GroupBox4.Controls.Add(Me.Label23)
        Me.GroupBox4.Controls.Add(Me.Label_ETF_m)
        Me.GroupBox4.Location = New System.Drawing.Point(16, 224)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(192, 56)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Elapsed Time:"
        '
        'Label_ETF_h
        '
        Me.Label_ETF_h.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_ETF_h.Location = New System.Drawing.Point(48, 16)
        Me.Label_ETF_h.Name = "Label_ETF_h"
        Me.Label_ETF_h.Size = New System.Drawing.Size(32, 16)
        Me.Label_ETF_h.TabIndex = 7
        Me.Label_ETF_h.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(176, 32)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(8, 16)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "s"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(128, 16)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(16, 16)
        Me.Label19.TabIndex = 7
        Me.Label19.Text = "m"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(80, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(16, 16)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "h"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_ETT_h
        '
        Me.Label_ETT_h.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_ETT_h.Location = New System.Drawing.Point(48, 32)
        Me.Label_ETT_h.Name = "Label_ETT_h"
        Me.Label_ETT_h.Size = New System.Drawing.Size(32, 16)
        Me.Label_ETT_h.TabIndex = 7
        Me.Label_ETT_h.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_ETT_m
        '
        Me.Label_ETT_m.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_ETT_m.Location = New System.Drawing.Point(96, 32)
        Me.Label_ETT_m.Name = "Label_ETT_m"
        Me.Label_ETT_m.Size = New System.Drawing.Size(32, 16)
        Me.Label_ETT_m.TabIndex = 7
        Me.Label_ETT_m.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(33, 16)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "File:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_ETF_s
        '
        Me.Label_ETF_s.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_ETF_s.Location = New System.Drawing.Point(144, 16)
        Me.Label_ETF_s.Name = "Label_ETF_s"
        Me.Label_ETF_s.Size = New System.Drawing.Size(32, 16)
        Me.Label_ETF_s.TabIndex = 7
        Me.Label_ETF_s.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(128, 32)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(16, 16)
        Me.Label17.TabIndex = 7
        Me.Label17.Text = "m"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_ETT_s
        '
        Me.Label_ETT_s.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_ETT_s.Location = New System.Drawing.Point(144, 32)
        Me.Label_ETT_s.Name = "Label_ETT_s"
        Me.Label_ETT_s.Size = New System.Drawing.Size(32, 16)
        Me.Label_ETT_s.TabIndex = 7
        Me.Label_ETT_s.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(8, 32)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(33, 16)
        Me.Label21.TabIndex = 7
        Me.Label21.Text = "Total:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(80, 32)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(16, 16)
        Me.Label22.TabIndex = 7
        Me.Label22.Text = "h"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(176, 16)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(8, 16)
        Me.Label23.TabIndex = 7
        Me.Label23.Text = "s"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_ETF_m
        '
        Me.Label_ETF_m.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_ETF_m.Location = New System.Drawing.Point(96, 16)
        Me.Label_ETF_m.Name = "Label_ETF_m"
        Me.Label_ETF_m.Size = New System.Drawing.Size(32, 16)
        Me.Label_ETF_m.TabIndex = 7
        Me.Label_ETF_m.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Label_CurrTask)
        Me.GroupBox2.Controls.Add(Me.ProgressBar_Task)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label_FileProgress)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(896, 40)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Current Task"
        '
        'Label_CurrTask
        '
        Me.Label_CurrTask.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_CurrTask.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_CurrTask.Location = New System.Drawing.Point(8, 12)
        Me.Label_CurrTask.Name = "Label_CurrTask"
        Me.Label_CurrTask.Size = New System.Drawing.Size(528, 24)
        Me.Label_CurrTask.TabIndex = 7
        Me.Label_CurrTask.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProgressBar_Task
        '
        Me.ProgressBar_Task.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar_Task.Location = New System.Drawing.Point(648, 16)
        Me.ProgressBar_Task.Name = "ProgressBar_Task"
        Me.ProgressBar_Task.Size = New System.Drawing.Size(152, 16)
        Me.ProgressBar_Task.Step = 20
        Me.ProgressBar_Task.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(560, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "File Progress:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_FileProgress
        '
        Me.Label_FileProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FileProgress.Location = New System.Drawing.Point(800, 16)
        Me.Label_FileProgress.Name = "Label_FileProgress"
        Me.Label_FileProgress.Size = New System.Drawing.Size(88, 16)
        Me.Label_FileProgress.TabIndex = 12
        Me.Label_FileProgress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button_Abort
        '
        Me.Button_Abort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Abort.Enabled = False
        Me.Button_Abort.Location = New System.Drawing.Point(736, 240)
        Me.Button_Abort.Name = "Button_Abort"
        Me.Button_Abort.Size = New System.Drawing.Size(64, 32)
        Me.Button_Abort.TabIndex = 4
        Me.Button_Abort.Text = "Abort"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.Label_RTF_h)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label_RTT_h)
        Me.GroupBox3.Controls.Add(Me.Label_RTT_m)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label_RTF_s)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label_RTT_s)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.Label_RTF_m)
        Me.GroupBox3.Location = New System.Drawing.Point(216, 224)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(192, 56)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Est. Remaining Time:"
        '
        'Label_RTF_h
        '
        Me.Label_RTF_h.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_RTF_h.Location = New System.Drawing.Point(48, 16)
        Me.Label_RTF_h.Name = "Label_RTF_h"
        Me.Label_RTF_h.Size = New System.Drawing.Size(32, 16)
        Me.Label_RTF_h.TabIndex = 7
        Me.Label_RTF_h.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(176, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(8, 16)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "s"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(128, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(16, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "m"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(80, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(16, 16)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "h"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_RTT_h
        '
        Me.Label_RTT_h.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_RTT_h.Location = New System.Drawing.Point(48, 32)
        Me.Label_RTT_h.Name = "Label_RTT_h"
        Me.Label_RTT_h.Size = New System.Drawing.Size(32, 16)
        Me.Label_RTT_h.TabIndex = 7
        Me.Label_RTT_h.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_RTT_m
        '
        Me.Label_RTT_m.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_RTT_m.Location = New System.Drawing.Point(96, 32)
        Me.Label_RTT_m.Name = "Label_RTT_m"
        Me.Label_RTT_m.Size = New System.Drawing.Size(32, 16)
        Me.Label_RTT_m.TabIndex = 7
        Me.Label_RTT_m.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(33, 16)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "File:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_RTF_s
        '
        Me.Label_RTF_s.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_RTF_s.Location = New System.Drawing.Point(144, 16)
        Me.Label_RTF_s.Name = "Label_RTF_s"
        Me.Label_RTF_s.Size = New System.Drawing.Size(32, 16)
        Me.Label_RTF_s.TabIndex = 7
        Me.Label_RTF_s.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(128, 32)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(16, 16)
        Me.Label11.TabIndex = 7
        Me.Label11.Text = "m"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_RTT_s
        '
        Me.Label_RTT_s.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_RTT_s.Location = New System.Drawing.Point(144, 32)
        Me.Label_RTT_s.Name = "Label_RTT_s"
        Me.Label_RTT_s.Size = New System.Drawing.Size(32, 16)
        Me.Label_RTT_s.TabIndex = 7
        Me.Label_RTT_s.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 32)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(33, 16)
        Me.Label14.TabIndex = 7
        Me.Label14.Text = "Total:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(80, 32)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(16, 16)
        Me.Label15.TabIndex = 7
        Me.Label15.Text = "h"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(176, 16)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(8, 16)
        Me.Label18.TabIndex = 7
        Me.Label18.Text = "s"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_RTF_m
        '
        Me.Label_RTF_m.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_RTF_m.Location = New System.Drawing.Point(96, 16)
        Me.Label_RTF_m.Name = "Label_RTF_m"
        Me.Label_RTF_m.Size = New System.Drawing.Size(32, 16)
        Me.Label_RTF_m.TabIndex = 7
        Me.Label_RTF_m.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label24
        '
        Me.Label24.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label24.Location = New System.Drawing.Point(568, 288)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(96, 16)
        Me.Label24.TabIndex = 12
        Me.Label24.Text = "Overall Progress:"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label25
        '
        Me.Label25.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label25.Location = New System.Drawing.Point(8, 288)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(152, 16)
        Me.Label25.TabIndex = 12
        Me.Label25.Text = "Estimated Completion Time:"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ProgressBar_Total
        '
        Me.ProgressBar_Total.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar_Total.Location = New System.Drawing.Point(664, 288)
        Me.ProgressBar_Total.Name = "ProgressBar_Total"
        Me.ProgressBar_Total.Size = New System.Drawing.Size(152, 16)
        Me.ProgressBar_Total.Step = 20
        Me.ProgressBar_Total.TabIndex = 9
        '
        'Label_TotalProgress
        '
        Me.Label_TotalProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_TotalProgress.Location = New System.Drawing.Point(816, 288)
        Me.Label_TotalProgress.Name = "Label_TotalProgress"
        Me.Label_TotalProgress.Size = New System.Drawing.Size(88, 16)
        Me.Label_TotalProgress.TabIndex = 12
        Me.Label_TotalProgress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_ETA
        '
        Me.Label_ETA.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label_ETA.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_ETA.Location = New System.Drawing.Point(168, 288)
        Me.Label_ETA.Name = "Label_ETA"
        Me.Label_ETA.Size = New System.Drawing.Size(240, 16)
        Me.Label_ETA.TabIndex = 12
        Me.Label_ETA.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button_EditFile
        '
        Me.Button_EditFile.Location = New System.Drawing.Point(104, 176)
        Me.Button_EditFile.Name = "Button_EditFile"
        Me.Button_EditFile.Size = New System.Drawing.Size(72, 24)
        Me.Button_EditFile.TabIndex = 1
        Me.Button_EditFile.Text = "Edit File"
        '
        'CB_ClearList
        '
        Me.CB_ClearList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_ClearList.Location = New System.Drawing.Point(856, 176)
        Me.CB_ClearList.Name = "CB_ClearList"
        Me.CB_ClearList.Size = New System.Drawing.Size(72, 24)
        Me.CB_ClearList.TabIndex = 1
        Me.CB_ClearList.Text = "Clear List"
        '
        'SaveLogFileDialog
        '
        Me.SaveLogFileDialog.FileName = "rensaTra_Log"
        Me.SaveLogFileDialog.Filter = "Text Files (*.txt)|*.txt"
        '
        'OpenFileListDialog
        '
        Me.OpenFileListDialog.Filter = "RensaTra File list (*.vml)|*.vml"
        '
        'SaveFileListDialog
        '
        Me.SaveFileListDialog.Filter = "RensaTra File list (*.vml)|*.vml"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.Filter = "Text Files (*.txt)|*.txt"
        '
        'Timer_Move
        '
        Me.Timer_Move.Interval = 500
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(944, 553)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CB_MoveFileUp)
        Me.Controls.Add(Me.Button_AddFile)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Button_DelFIle)
        Me.Controls.Add(Me.CB_MoveFileDown)
        Me.Controls.Add(Me.Button_EditFile)
        Me.Controls.Add(Me.CB_ClearList)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimumSize = New System.Drawing.Size(800, 464)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RensaTra Analyzer"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
