' Loads and saves four processing limits as "name:<tab>value" lines, using either the default or
' the current settings path, and reads any such file into an array of values. Lines are read by
' position, so the read order must match the write order.
Imports System.IO

Module Mod_Var

    Public Sub Read_ProcSett(Optional Def As Boolean = False)
        If Def Then SR1 = New StreamReader(SettProc_DefPath) Else SR1 = New StreamReader(SettProc_CurrPath)
        ' Only the text after the first tab is used, and Val turns non-numeric text into 0.
        Set_ScoreLenMax = Val(Split(SR1.ReadLine, vbTab)(1))
        Set_RepLenMax = Val(Split(SR1.ReadLine, vbTab)(1))
        Set_SubLenMax = Val(Split(SR1.ReadLine, vbTab)(1))
        Set_BatchSize = Val(Split(SR1.ReadLine, vbTab)(1))
        SR1.Close()
    End Sub

    Public Sub Write_ProcSett(Optional Def As Boolean = False)
        If Def Then SW1 = New StreamWriter(SettProc_DefPath) Else SW1 = New StreamWriter(SettProc_CurrPath)
        SW1.WriteLine("Set_ScoreLenMax:" & vbTab & Set_ScoreLenMax)
        SW1.WriteLine("Set_RepLenMax:" & vbTab & Set_RepLenMax)
        SW1.WriteLine("Set_SubLenMax:" & vbTab & Set_SubLenMax)
        SW1.WriteLine("Set_BatchSize:" & vbTab & Set_BatchSize)
        SW1.Close()
    End Sub


    ''' <summary>
    ''' Returns one Val-converted value per line as Objects; an empty file returns Nothing.
    ''' </summary>
    Public Function Read_SetArr(SettFilePath As String)
        SR1 = New StreamReader(SettFilePath)
        CurrLine = SR1.ReadLine
        Dim CurrArr() As Object = Nothing, I As Integer = 0

        Do While IsNothing(CurrLine) = False
            I += 1
            ReDim Preserve CurrArr(I - 1)
            CurrArr(I - 1) = Val(Split(CurrLine, vbTab)(1))
            CurrLine = SR1.ReadLine
        Loop
        SR1.Close()

        Return CurrArr
    End Function


End Module
