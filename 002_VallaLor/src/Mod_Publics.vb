''' <summary>
''' Holds program-wide shared state: a reference to the main form, the hairpin details form and a
''' statistics scorer, file paths built from the executable's folder, shared readers and writers,
''' and integer run settings. Every path is fixed once when the module is first used. It joins the
''' executable's folder with a backslash and a folder name, either TempFiles or ProgFiles, plus a
''' file name. The RNAFold and RNAPlot executables get one path in each folder. Settings files come
''' in pairs: a current file and a default file. Note that VB.NET gives every name in a `Dim a, b As
''' Integer` list the stated type, so a to z are all Integer.
''' </summary>
Module Mod_Publics
    Public Form_HPDetails As Form_HairpinInfo
    Public Abort_AfterCurrentJob As Boolean
    Public a, b, c, d, e, x, y, z As Integer
    Public CurrLine As String
    Public MainForm As Form1
    Public BackupDir As String
    Public Bo1 As Boolean = False
    Public TempFolder As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\TempFiles"
    Public RNAFoldTmpPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\TempFiles\RNAFold.exe"
    Public RNAPlotTmpPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\TempFiles\RNAPlot.exe"
    Public RNAFoldPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\ProgFiles\RNAFold.exe"
    Public RNAPlotPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\ProgFiles\RNAPlot.exe"
    Public SettFile_CurrPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\ProgFiles\SettFile_Curr.txt"
    Public SettFile_DefPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\ProgFiles\SettFile_Def.txt"
    Public SettProc_CurrPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\ProgFiles\SettProc_Curr.txt"
    Public SettProc_DefPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\ProgFiles\SettProc_Def.txt"
    Public SettScore_CurrPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\ProgFiles\SettScore_Curr.txt"
    Public SettScore_DefPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\ProgFiles\SettScore_Def.txt"
    Public DHP_FilePath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\TempFiles\DHP.hpl"
    Public RHP_FilePath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\TempFiles\RHP.hpl"
    Public RF_BatPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\TempFiles\RF_Bat.bat"
    Public RF_SrcPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\TempFiles\RF_Src.txt"
    Public RF_OutPath As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\TempFiles\RF_Out.txt"
    Public SState As Integer
    Public SR1 As System.IO.StreamReader
    Public SR2 As System.IO.StreamReader
    Public SW1 As System.IO.StreamWriter
    Public SW2 As System.IO.StreamWriter
    Public SW_HP1 As System.IO.StreamWriter
    Public SW_HP2 As System.IO.StreamWriter
    Public Ini1, Ini2 As Boolean
    Public InpFileArr, OutpFileArr, Set_InpFileName, Set_OutpFileName, Set_InpFile, Set_OutpFile As Object
    Public Set_Stat, Set_Conf, Set_Orient, Set_WindSize, Set_StepSize, Set_BatchSize, Set_ScoreLenMax, Set_SubLenMax, Set_RepLenMax, Set_MinHPLen, Set_MaxHPLen, Set_MinBS, Set_MaxBS, Set_MinRS, Set_MaxRS As Integer
    Public Prog_TotNucs As Integer
    Public StatScorer As StatisticsScorer
End Module
