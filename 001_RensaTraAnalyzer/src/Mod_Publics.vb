' Holds program-wide state: an analyzer built on the RNAFold folder beside the executable, a
' default job, settings file paths, shared readers and writers, and the integer processing
' settings read by other code.
Imports Microsoft

Module Mod_Publics

    Public VMA As RensaTraAnalyzer = New RensaTraAnalyzer(IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles\RNAFold"))
    ''' <summary>
    ''' Module fields initialize in declaration order, so VMA exists before this Job is built on it;
    ''' placed above VMA it would receive Nothing.
    ''' </summary>
    Public DefaultJob As Job = New Job(VMA)

    Public SettProc_CurrPath As String = IO.Path.GetDirectoryName(Application.ExecutablePath) & "\ProgFiles\SettProc_Curr.txt"
    Public SettProc_DefPath As String = IO.Path.GetDirectoryName(Application.ExecutablePath) & "\ProgFiles\SettProc_Def.txt"
    Public ReadRelVers As Boolean = True
    Public Abort_AfterCurrentJob As Boolean
    Public CurrLine As String
    Public Bo1 As Boolean = False
    Public MainForm As Form1

    Public BackupDir As String
    Public SState As Integer
    Public SR1, SR2 As IO.StreamReader
    Public SW1, SW2, SW_HP1, SW_HP2 As IO.StreamWriter
    Public Ini1, Ini2 As Boolean
    Public InpFileArr, OutpFileArr, Set_InpFileName, Set_OutpFileName, Set_InpFile, Set_OutpFile As Object
    Public Set_Stat As Integer
    Public Set_Conf As Integer
    Public Set_Orient As Integer
    Public Set_WindSize As Integer
    Public Set_StepSize As Integer
    Public Set_BatchSize As Integer
    Public Set_ScoreLenMax, Set_SubLenMax, Set_RepLenMax As Integer
    Public Set_MinHPLen, Set_MaxHPLen, Set_MinBS, Set_MaxBS, Set_MinRS, Set_MaxRS As Integer

    Public Prog_TotNucs As Integer

End Module
