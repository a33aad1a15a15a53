' Clears the temp folder and saves and loads two groups of numeric settings as tab-separated text
' files, one line per setting written as name, colon, tab, value. Each Read_ sub takes its values
' by line position, not by name, so it must read in the same order its Write_ partner writes. The
' Def flag points both subs at the default file or the current file.
Imports System.IO
Module Mod_Var

	'Удаление временных файлов (картинки и прочее)
	Sub ClearTempDir()
		' A file that cannot be deleted, such as one still open, is skipped silently and the loop
		' goes on.
		For Each x As String In Directory.GetFiles(TempFolder)
			Try
				File.Delete(x)
			Catch

			End Try
		Next
	End Sub

	'Удаление временных файлов (картинки и прочее)
	Sub ClearTempFiles()
		Dim Ext

		' Unlike ClearTempDir there is no Try here, so a failed delete stops the loop and passes
		' the error to the caller.
		For Each x As String In Directory.GetFiles(TempFolder)
			Ext = Path.GetExtension(x)
			Select Case Ext
				Case ".ss", ".txt", ".bat"
					File.Delete(x)
			End Select
		Next
	End Sub

	'Удаление временных файлов с заданными расширениями
	Sub ClearSelTempFiles(ByVal ExtArr() As Object)
		Dim Ext

		For Each x As String In Directory.GetFiles(TempFolder)
			Ext = Path.GetExtension(x)
			' Entries must include the leading dot, since Path.GetExtension returns ".png" for
			' "a.png"; Exit For stops testing a file once it is deleted.
			For Each CurrExt As String In ExtArr
				If Ext = CurrExt Then
					File.Delete(x)
					Exit For
				End If
			Next
		Next
	End Sub

	Sub Read_FileSett(Optional ByVal Def As Boolean = False)
		If Def Then SR1 = New StreamReader(SettFile_DefPath) Else SR1 = New StreamReader(SettFile_CurrPath)
		' Element 1 of the tab split is the value, so "Set_Stat:<tab>3" gives 3; Val gives 0 for
		' text that is not a number, and a line with no tab throws.
		Set_Stat = Val(Split(SR1.ReadLine, vbTab)(1))
		Set_Conf = Val(Split(SR1.ReadLine, vbTab)(1))
		Set_Orient = Val(Split(SR1.ReadLine, vbTab)(1))
		Set_WindSize = Val(Split(SR1.ReadLine, vbTab)(1))
		Set_StepSize = Val(Split(SR1.ReadLine, vbTab)(1))
		Set_MinHPLen = Val(Split(SR1.ReadLine, vbTab)(1))
		Set_MaxHPLen = Val(Split(SR1.ReadLine, vbTab)(1))
		Set_MinBS = Val(Split(SR1.ReadLine, vbTab)(1))
		Set_MaxBS = Val(Split(SR1.ReadLine, vbTab)(1))
		Set_MinRS = Val(Split(SR1.ReadLine, vbTab)(1))
		Set_MaxRS = Val(Split(SR1.ReadLine, vbTab)(1))
		SR1.Close()
	End Sub

	Sub Write_FileSett(Optional ByVal Def As Boolean = False)
		If Def Then SW1 = New StreamWriter(SettFile_DefPath) Else SW1 = New StreamWriter(SettFile_CurrPath)
		SW1.WriteLine("Set_Stat:" & vbTab & Set_Stat)
		SW1.WriteLine("Set_Conf:" & vbTab & Set_Conf)
		SW1.WriteLine("Set_Orient:" & vbTab & Set_Orient)
		SW1.WriteLine("Set_WindSize:" & vbTab & Set_WindSize)
		SW1.WriteLine("Set_StepSize:" & vbTab & Set_StepSize)
		SW1.WriteLine("Set_MinHPLen:" & vbTab & Set_MinHPLen)
		SW1.WriteLine("Set_MaxHPLen:" & vbTab & Set_MaxHPLen)
		SW1.WriteLine("Set_MinBS:" & vbTab & Set_MinBS)
		SW1.WriteLine("Set_MaxBS:" & vbTab & Set_MaxBS)
		SW1.WriteLine("Set_MinRS:" & vbTab & Set_MinRS)
		SW1.WriteLine("Set_MaxRS:" & vbTab & Set_MaxRS)
		SW1.Close()
	End Sub

	Sub Read_ProcSett(Optional ByVal Def As Boolean = False)
		If Def Then SR1 = New StreamReader(SettProc_DefPath) Else SR1 = New StreamReader(SettProc_CurrPath)
		Set_ScoreLenMax = Val(Split(SR1.ReadLine, vbTab)(1))
		Set_RepLenMax = Val(Split(SR1.ReadLine, vbTab)(1))
		Set_SubLenMax = Val(Split(SR1.ReadLine, vbTab)(1))
		Set_BatchSize = Val(Split(SR1.ReadLine, vbTab)(1))
		SR1.Close()
	End Sub

	Sub Write_ProcSett(Optional ByVal Def As Boolean = False)
		If Def Then SW1 = New StreamWriter(SettProc_DefPath) Else SW1 = New StreamWriter(SettProc_CurrPath)
		SW1.WriteLine("Set_ScoreLenMax:" & vbTab & Set_ScoreLenMax)
		SW1.WriteLine("Set_RepLenMax:" & vbTab & Set_RepLenMax)
		SW1.WriteLine("Set_SubLenMax:" & vbTab & Set_SubLenMax)
		SW1.WriteLine("Set_BatchSize:" & vbTab & Set_BatchSize)
		SW1.Close()
	End Sub

	Function Read_SetArr(ByVal SettFilePath As String)
		Dim Obj()

		SR1 = New StreamReader(SettFilePath)
		CurrLine = SR1.ReadLine
		x = 0
		While Not IsNothing(CurrLine)
			x = x + 1
			ReDim Preserve Obj(x - 1)
			Obj(x - 1) = Val(Split(CurrLine, vbTab)(1))
			CurrLine = SR1.ReadLine
		End While
		SR1.Close()

		' With an empty file the loop never runs and Obj stays Nothing; a three-line file gives an
		' array with indices 0 to 2.
		Read_SetArr = Obj
	End Function
End Module
