' Runs command-line RNA tools kept in an "RNAFold" folder beside the application executable,
' feeding them sequences through a scratch file and parsing their text output. Each function
' follows the same steps: switch the current drive and directory to that folder, delete every
' non-.exe file there, write a one-line batch file and a sequence file, run the batch hidden and
' wait, read FoldFile.txt, then restore the old directory and delete the scratch files again. The
' folder, the fixed file names and the process-wide current directory are shared by all three
' functions, so calls must not overlap. A single value gives a single result, an array gives an
' array with one entry per element in order, and any failure or missing output gives Nothing.
Imports System.IO
Module Mod_RNAFold

    Sub test()
        Dim ff As New Bitmap(200, 200)
    End Sub


    ''' <summary>
    ''' Returns the structure string for one sequence, or an array of them, taken as the first
    ''' space-separated token of the third line of each output record.
    ''' </summary>
    Function RNAFold(ByVal Seq)
        ' Saved so the caller's working drive and directory can be put back after the run, whether
        ' or not folding succeeded.
        Dim OldCurDir As Object = CurDir()
        Dim RNAFoldDir = Path.Combine(System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), "RNAFold")
        Dim RNAFoldExePath = Path.Combine(RNAFoldDir, "RNAfold.exe")
        Dim RFBatchOpath As String = Path.Combine(RNAFoldDir, "RF_Bat.bat")
        Dim SeqFilePath As String = Path.Combine(RNAFoldDir, "SeqFile.txt")
        Dim FoldFilePath As String = Path.Combine(RNAFoldDir, "FoldFile.txt")
        ' Fixed to True, so the batch file always passes -noLP.
        Dim isLP = True

        Dim sw As StreamWriter
        Dim sr As StreamReader
        Try
            ' ChDir does not change the current drive, so the drive is switched first using the
            ' path's first character.
            ChDrive(Mid(RNAFoldDir, 1, 1))
            ChDir(RNAFoldDir)
            ' Clears leftovers from any earlier run so a stale FoldFile.txt cannot be read as this
            ' run's output; any file whose extension is not exactly ".exe" is removed.
            For Each foundFile As String In System.IO.Directory.GetFiles(RNAFoldDir)
                If System.IO.Path.GetExtension(foundFile) <> ".exe" Then
                    System.IO.File.Delete(foundFile)
                End If
            Next
            ' The batch uses bare file names with 0< and 1> redirection, which resolve only
            ' because the current directory is now the RNAFold folder.
            sw = New StreamWriter(RFBatchOpath, False)
            If isLP = True Then
                sw.Write("Rnafold.exe -noLP 0<SeqFile.txt 1>FoldFile.txt") 'no lonely pairs and standard promt  
            Else
                sw.Write("Rnafold.exe <SeqFile.txt >FoldFile.txt") 'With lonely pairs and standard promt
            End If
            sw.Close()

            sw = New StreamWriter(SeqFilePath, False)
            ' For an array of "ACGU" and "GGCC" the file becomes ">Seq1", "ACGU", ">Seq2", "GGCC"
            ' on four lines, with no line break after the last sequence.
            If IsArray(Seq) Then
                For i = 0 To UBound(Seq)
                    If i > 0 Then sw.Write(vbCrLf)
                    sw.WriteLine(">Seq" & i + 1)
                    sw.Write(Seq(i))
                Next
            Else
                sw.WriteLine(">Seq1")
                sw.Write(Seq)
            End If
            sw.Close()

            Dim proc2 As New System.Diagnostics.Process
            proc2.StartInfo.FileName = RFBatchOpath
            proc2.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            ' WaitForExit blocks the calling thread until the batch and the tool finish, so the
            ' output file is complete before it is read.
            proc2.Start()
            proc2.WaitForExit()
            proc2.Dispose()

            ' If the tool produced no output, Exit Try skips parsing and the function returns its
            ' default Nothing.
            If File.Exists(FoldFilePath) = False Then
                Exit Try
            End If
            sr = New StreamReader(FoldFilePath)
            ' Each record is read as exactly three lines, so the output must stay in step with the
            ' input; a shorter file makes Split fail on Nothing and lands in the Catch.
            If IsArray(Seq) Then
                Dim RFstr2(UBound(Seq))
                Dim RFStr2Count As Integer = 0
                For i = 0 To UBound(Seq)
                    sr.ReadLine()
                    sr.ReadLine()
                    RFstr2(i) = Split(sr.ReadLine, " ")(0)
                Next
                sr.Close()
                RNAFold = RFstr2
            Else
                sr.ReadLine()
                sr.ReadLine()
                Dim tmp = sr.ReadLine
                Dim RFstr2 = Split(tmp, " ")(0)
                sr.Close()
                RNAFold = RFstr2
            End If
        Catch ex As Exception
            ' The error is shown to the user, both streams are closed while ignoring failures from
            ' streams never opened, and Nothing is returned.
            MsgBox(ex.Message)
            Try
                sr.Close()
            Catch ee As Exception

            End Try
            Try
                sw.Close()
            Catch ee2 As Exception

            End Try
            RNAFold = Nothing
        End Try

        Try
            ' Runs after both success and failure; errors here are swallowed so cleanup never
            ' changes the result.
            ChDrive(Mid(OldCurDir, 1, 1))
            ChDir(OldCurDir)

            For Each foundFile2 As String In System.IO.Directory.GetFiles(RNAFoldDir)
                If System.IO.Path.GetExtension(foundFile2) <> ".exe" Then
                    System.IO.File.Delete(foundFile2)
                End If
            Next
        Catch ex3 As Exception
        End Try

    End Function

    ''' <summary>
    ''' Returns a multi-line block per sequence; EnergyRange goes to RNAsubopt's -e option and
    ''' defaults to 1.
    ''' </summary>
    Function SubOptRNAFold(ByVal Seq, Optional ByVal EnergyRange = 1) ' Get Suboptimal folding
        Dim OldCurDir As Object = CurDir()
        Dim RNAFoldDir = Path.Combine(System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), "RNAFold")
        Dim RNAFoldExePath = Path.Combine(RNAFoldDir, "RNAfold.exe")
        Dim RFBatchOpath As String = Path.Combine(RNAFoldDir, "RF_Bat.bat")
        Dim SeqFilePath As String = Path.Combine(RNAFoldDir, "SeqFile.txt")
        Dim FoldFilePath As String = Path.Combine(RNAFoldDir, "FoldFile.txt")
        Dim isLP = True
        Dim sw As StreamWriter, sr As StreamReader
        Try
            ChDrive(Mid(RNAFoldDir, 1, 1))
            ChDir(RNAFoldDir)
            For Each foundFile As String In System.IO.Directory.GetFiles(RNAFoldDir)
                If System.IO.Path.GetExtension(foundFile) <> ".exe" Then
                    System.IO.File.Delete(foundFile)
                End If
            Next
            sw = New StreamWriter(RFBatchOpath, False)
            If isLP = True Then
                ' Val plus the invariant culture keeps the decimal point, so 1.5 becomes "-e 1.5"
                ' on any system locale.
                sw.Write("RNAsubopt.exe -e " & Val(EnergyRange).ToString(Globalization.CultureInfo.InvariantCulture) & " -noLP 0<SeqFile.txt 1>FoldFile.txt") 'no lonely pairs and standard promt  
            Else
                sw.Write("RNAsubopt.exe -e " & Val(EnergyRange).ToString(Globalization.CultureInfo.InvariantCulture) & " 0<SeqFile.txt 1>FoldFile.txt") 'with lonely pairs and standard promt  
            End If
            sw.Close()

            sw = New StreamWriter(SeqFilePath, False)
            If IsArray(Seq) Then
                For i = 0 To UBound(Seq)
                    If i > 0 Then sw.Write(vbCrLf)
                    sw.WriteLine(">Seq" & i + 1)
                    sw.Write(Seq(i))
                Next
            Else
                sw.WriteLine(">Seq1")
                sw.Write(Seq)
            End If
            sw.Close()

            Dim proc2 As New System.Diagnostics.Process
            proc2.StartInfo.FileName = RFBatchOpath
            proc2.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            proc2.Start()
            proc2.WaitForExit()
            proc2.Dispose()

            ' line starts empty, so the first record's search reads forward until a header line.
            Dim line, f
            If File.Exists(FoldFilePath) = False Then
                Exit Try
            End If
            sr = New StreamReader(FoldFilePath)
            If IsArray(Seq) Then
                Dim RFstr2(UBound(Seq))
                Dim RFStr2Count As Integer = 0
                For i = 0 To UBound(Seq)
                    ' Skips to the next line starting with ">"; if the file ends first, Exit For
                    ' leaves the remaining array entries as Nothing.
                    While Mid(line, 1, 1) <> ">"
                        line = sr.ReadLine
                        If IsNothing(line) Then Exit For
                    End While
                    ' Drops the line after the header and starts the block with the line after
                    ' that.
                    line = sr.ReadLine
                    f = sr.ReadLine
                    ' Appends lines with CrLf until the next header or end of file; the header
                    ' left in line lets the next iteration's search end at once.
                    Do While True
                        line = sr.ReadLine
                        If Mid(line, 1, 1) = ">" Then Exit Do
                        If IsNothing(line) Then Exit Do
                        f &= vbCrLf & line
                    Loop
                    RFstr2(i) = f
                Next
                sr.Close()
                SubOptRNAFold = RFstr2
            Else
                ' The single-sequence case does not search for a header: it skips two lines and
                ' collects from the third to the next header or the end.
                sr.ReadLine()
                sr.ReadLine()
                f = sr.ReadLine
                Do While True
                    line = sr.ReadLine
                    If Mid(line, 1, 1) = ">" Then Exit Do
                    If IsNothing(line) Then Exit Do
                    f &= vbCrLf & line
                Loop
                sr.Close()
                SubOptRNAFold = f
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Try
                sr.Close()
            Catch ee As Exception

            End Try
            Try
                sw.Close()
            Catch ee2 As Exception

            End Try
            SubOptRNAFold = Nothing
        End Try

        Try
            ChDrive(Mid(OldCurDir, 1, 1))
            ChDir(OldCurDir)

            For Each foundFile2 As String In System.IO.Directory.GetFiles(RNAFoldDir)
                If System.IO.Path.GetExtension(foundFile2) <> ".exe" Then
                    System.IO.File.Delete(foundFile2)
                End If
            Next
        Catch ex3 As Exception
        End Try

    End Function

    ''' <summary>
    ''' Evaluates given sequence-and-structure input with RNAeval and returns the energy as a
    ''' number, or an array of numbers for an array input.
    ''' </summary>
    Function RNAFoldEnergy(ByVal SeqFoldStr) ' Must be in correct format
        Dim OldCurDir As Object = CurDir()
        Dim RNAFoldDir = Path.Combine(System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), "RNAFold")
        Dim RNAFoldExePath = Path.Combine(RNAFoldDir, "RNAfold.exe")
        Dim RFBatchOpath As String = Path.Combine(RNAFoldDir, "RF_Bat.bat")
        Dim SeqFilePath As String = Path.Combine(RNAFoldDir, "SeqFile.txt")
        Dim FoldFilePath As String = Path.Combine(RNAFoldDir, "FoldFile.txt")
        Dim isLP = True

        Dim sw As StreamWriter
        Dim sr As StreamReader
        Try
            ChDrive(Mid(RNAFoldDir, 1, 1))
            ChDir(RNAFoldDir)
            For Each foundFile As String In System.IO.Directory.GetFiles(RNAFoldDir)
                If System.IO.Path.GetExtension(foundFile) <> ".exe" Then
                    System.IO.File.Delete(foundFile)
                End If
            Next
            sw = New StreamWriter(RFBatchOpath, False)
            ' No -noLP option here; isLP is not consulted by this function.
            sw.Write("RNAeval.exe <SeqFile.txt >FoldFile.txt")
            sw.Close()

            sw = New StreamWriter(SeqFilePath, False)
            If IsArray(SeqFoldStr) Then
                For i = 0 To UBound(SeqFoldStr)
                    If i > 0 Then sw.Write(vbCrLf)
                    sw.WriteLine(">Seq" & i + 1)
                    sw.Write(SeqFoldStr(i))
                Next
            Else
                sw.WriteLine(">Seq1")
                sw.Write(SeqFoldStr)
            End If
            sw.Close()

            Dim proc2 As New System.Diagnostics.Process
            proc2.StartInfo.FileName = RFBatchOpath
            proc2.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            proc2.Start()
            proc2.WaitForExit()
            proc2.Dispose()

            If File.Exists(FoldFilePath) = False Then
                Exit Try
            End If
            sr = New StreamReader(FoldFilePath)
            Dim line
            Dim Energy
            If IsArray(SeqFoldStr) Then
                Dim RFstr2(UBound(SeqFoldStr))
                Dim RFStr2Count As Integer = 0
                For i = 0 To UBound(SeqFoldStr)
                    ' Finds the next header; on later records this skips past the previous
                    ' record's remaining lines.
                    While Mid(line, 1, 1) <> ">"
                        line = sr.ReadLine
                        If IsNothing(line) Then Exit For
                    End While
                    ' The line after the header is skipped and the energy is parsed from the one
                    ' after it.
                    line = sr.ReadLine
                    Energy = sr.ReadLine
                    ' Takes the text between " (" and the following ")"; for "((..)) (-1.20)" that
                    ' gives "-1.20" and Val returns -1.2, while a line without " (" throws and
                    ' lands in the Catch.
                    Energy = Val(Split(Split(Energy, " (")(1), ")")(0))
                    RFstr2(i) = Energy
                Next
                sr.Close()
                RNAFoldEnergy = RFstr2
            Else
                ' Same three-line layout as the array case, but read from the top without
                ' searching for a header.
                sr.ReadLine()
                sr.ReadLine()
                Energy = sr.ReadLine
                Energy = Split(Energy, " (")(1)
                Energy = Split(Energy, ")")(0)
                ' Val reads the leading number with a period as decimal separator regardless of
                ' culture, and gives 0 if the text is not numeric.
                Energy = Val(Energy)
                sr.Close()
                RNAFoldEnergy = Energy
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Try
                sr.Close()
            Catch ee As Exception

            End Try
            Try
                sw.Close()
            Catch ee2 As Exception

            End Try
            RNAFoldEnergy = Nothing
        End Try

        Try
            ChDrive(Mid(OldCurDir, 1, 1))
            ChDir(OldCurDir)

            For Each foundFile2 As String In System.IO.Directory.GetFiles(RNAFoldDir)
                If System.IO.Path.GetExtension(foundFile2) <> ".exe" Then
                    System.IO.File.Delete(foundFile2)
                End If
            Next
        Catch ex3 As Exception
        End Try
    End Function

End Module
