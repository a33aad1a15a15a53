' Runs an external folding executable from HomeDirectory over a list of sequences and collects its
' results for each entry. Analyze first deletes old RF_ files. It then writes every entry to
' RF_In.txt under an >RF_<index> header, feeds that file to the module on standard input and saves
' standard output as RF_Out.txt. Read_OutputFile then maps each header back to its entry by index.
' Each Entry gets a FoldResultList of structure strings and energies, with coordinates and pairs
' optionally read from RF_<index>_ss.ps files. The instance fields supply the defaults for the
' parameterless Analyze overload.
Imports System.IO

Partial Public Class RNAFold
    Public noLP As Boolean = True
    Public Entries As New EntryList
    Dim ReqTime As TimeSpan
    Public FoldModule As Executable = Executable.RNAFold
    Public ExecMode As ExecutionMode = ExecutionMode.Process
    Public ReadPostScript As Boolean = False
    Public HomeDirectory As String

    Public Enum Executable
        RNAFold
        RNAEval
        RNASubopt
        RNAPlot
    End Enum
    Public Enum ExecutionMode
        Process
        Shell
    End Enum

    Sub New(HomeDirectory As String)
        Me.HomeDirectory = HomeDirectory
    End Sub

    ''' <summary>
    ''' Gives the wall time of the latest Analyze call, from before the directory cleanup until the
    ''' module's output came back; before any run the field keeps its zero default.
    ''' </summary>
    Public Function RequiredTime() As TimeSpan
        If IsNothing(ReqTime) Then Return Nothing Else Return ReqTime
    End Function

    ''' <summary>
    ''' Any value outside the four named cases falls back to RNAfold.exe.
    ''' </summary>
    Public Function Get_Module_Name(FoldModule As Executable) As String
        If FoldModule = Executable.RNAFold Then Return "RNAfold.exe"
        If FoldModule = Executable.RNAEval Then Return "RNAeval.exe"
        If FoldModule = Executable.RNASubopt Then Return "RNAsubopt.exe"
        If FoldModule = Executable.RNAPlot Then Return "RNAplot.exe"
        Return "RNAfold.exe"
    End Function

    Public Function Get_AllModuleNames() As String()
        Dim Res(3) As String
        Res(0) = "RNAfold.exe"
        Res(1) = "RNAeval.exe"
        Res(2) = "RNAsubopt.exe"
        Res(3) = "RNAplot.exe"
        Return Res
    End Function

    ''' <summary>
    ''' Joins the exe name and the argument string. For example, RNAFold with noLP gives
    ''' "RNAfold.exe -noLP &lt;RF_In.txt &gt;RF_Out.txt", a command line that relies on shell
    ''' redirection rather than on the pipes RunModule sets up.
    ''' </summary>
    Public Function Get_BatchFile_Text(FoldModule As Executable, noLP As Boolean) As String

        Return Me.Get_Module_Name(FoldModule) & Me.Get_Module_Arguments(FoldModule, noLP)
    End Function

    Public Function Get_Module_Arguments(FoldModule As Executable) As String
        Return Get_Module_Arguments(FoldModule, Me.noLP)
    End Function

    Private Function Get_Module_Arguments(FoldModule As Executable, noLP As Boolean) As String
        ' The leading space lets this be appended straight after the exe name. RNAFold and
        ' RNASubopt send output to RF_Out.txt, but RNAEval and RNAPlot only read RF_In.txt. For
        ' example, RNAFold with noLP set gives " -noLP <RF_In.txt >RF_Out.txt".
        Dim BatchTxt As String

        If FoldModule = Executable.RNAFold OrElse FoldModule = Executable.RNASubopt Then
            If noLP Then BatchTxt += " -noLP"
            BatchTxt += " <RF_In.txt >RF_Out.txt"
        ElseIf FoldModule = Executable.RNAEval OrElse FoldModule = Executable.RNAPlot Then
            BatchTxt += " <RF_In.txt"
        Else
            BatchTxt += " <RF_In.txt >RF_Out.txt"
        End If

        Return BatchTxt
    End Function

    Public Function Get_Module_Path(FoldModule As Executable) As String

        Return Path.Combine(Me.HomeDirectory, Get_Module_Name(FoldModule))
    End Function

    Public Function Get_BatchFile_Path() As String

        Return Path.Combine(Me.HomeDirectory, "RF_Bat.bat")
    End Function

    ''' <summary>
    ''' Overwrites RF_Bat.bat on each call; because the name starts with RF_, the next
    ''' CleanDirectory, and so every Analyze, deletes it again.
    ''' </summary>
    Public Sub Write_BatchFile(FoldModule As Executable, noLP As Boolean)
        Dim SW As New StreamWriter(Get_BatchFile_Path, False)

        SW.Write(Get_BatchFile_Text(FoldModule, noLP))
        SW.Close()
    End Sub

    ''' <summary>
    ''' Wraps one sequence in a fresh list, so the instance's Entries stay untouched; the caller
    ''' reads the results and AnalysisOK from the returned list.
    ''' </summary>
    Public Function Analyze(Sequence As String, FoldModule As Executable, ReadPostScript As Boolean, _
        noLP As Boolean, ExecMode As ExecutionMode) As EntryList
        Dim Res As New EntryList
        Res.Add(Sequence)
        Analyze(Res, FoldModule, ReadPostScript, noLP, ExecMode)
        Return Res
    End Function

    ''' <summary>
    ''' Runs the module on EntryList through RF_In.txt and RF_Out.txt in HomeDirectory. The list
    ''' counts as analyzed only when the output was read and every entry got a result.
    ''' </summary>
    Public Sub Analyze(EntryList As EntryList, FoldModule As Executable, ReadPostScript As Boolean, _
        noLP As Boolean, ExecMode As ExecutionMode)
        ' Timing starts before cleanup and input writing, so ReqTime includes the file work and
        ' not just the module run.
        Dim StartTime As Date = Now
        ' Flags and old results are reset first, so an early exit after a failed start leaves the
        ' list and every entry marked not analyzed.
        EntryList.AnalysisOK = False
        For Each I As Entry In EntryList
            I.FoldResults.Clear()
            I.AnalysisOK = False
        Next
        CleanDirectory()
        Write_ImputFile(EntryList, FoldModule, ReadPostScript)

        Dim Args As String = Get_Module_Arguments(FoldModule, noLP)
        ' Only the part before the first "<" is passed as arguments, because input and output go
        ' through redirected pipes. For example, " -noLP <RF_In.txt >RF_Out.txt" becomes "-noLP",
        ' and RNAEval's " <RF_In.txt" becomes an empty string.
        Dim OutText As String = RunModule(Get_Module_Path(FoldModule), Split(Args, "<")(0).Trim, HomeDirectory, "RF_In.txt")
        ReqTime = Now - StartTime
        ' Nothing here means the process could not be started.
        If IsNothing(OutText) Then Exit Sub
        ' Standard output is saved as RF_Out.txt only for modules whose arguments name that file;
        ' RNAPlot results are read from the .ps files instead.
        If Args.Contains(">RF_Out.txt") Then File.WriteAllText(Path.Combine(HomeDirectory, "RF_Out.txt"), OutText)

        If Read_OutputFile(EntryList, FoldModule, ReadPostScript) Then
            ' The list counts as OK only if parsing did not throw and each entry got at least one
            ' result; an empty list passes TrueForAll and counts as OK.
            EntryList.AnalysisOK = EntryList.TrueForAll(Function(E) E.FoldResults.Count > 0)
        End If
    End Sub

    ''' <summary>
    ''' Starts ModulePath in WorkDir with Arguments, feeds it InputFile from WorkDir on standard
    ''' input and returns what it wrote to standard output, or Nothing when it cannot be started.
    ''' </summary>
    Public Shared Function RunModule(ModulePath As String, Arguments As String, WorkDir As String, InputFile As String) As String
        Dim P As New Process
        P.StartInfo.FileName = ModulePath
        P.StartInfo.Arguments = Arguments
        P.StartInfo.WorkingDirectory = WorkDir
        P.StartInfo.UseShellExecute = False
        P.StartInfo.CreateNoWindow = True
        P.StartInfo.RedirectStandardInput = True
        P.StartInfo.RedirectStandardOutput = True
        Try
            P.Start()
        Catch ex As Exception
            Return Nothing
        End Try
        ' Reading standard output starts before the input is written, so a child that fills its
        ' output pipe while still reading input does not block both sides.
        Dim OutText = P.StandardOutput.ReadToEndAsync()
        P.StandardInput.Write(File.ReadAllText(Path.Combine(WorkDir, InputFile)))
        ' Closing standard input signals end of input, which lets the module finish and exit.
        P.StandardInput.Close()
        P.WaitForExit()
        ' Read after exit, the asynchronous read holds everything the child wrote before closing
        ' its output.
        Return OutText.Result
    End Function

    Public Sub Analyze(FoldModule As Executable, ReadPostScript As Boolean, noLP As Boolean, ExecMode As ExecutionMode)

        Analyze(Entries, FoldModule, ReadPostScript, noLP, ExecMode)
    End Sub

    Public Sub Analyze()

        Analyze(Entries, FoldModule, ReadPostScript, noLP, ExecMode)
    End Sub

    ''' <summary>
    ''' Deletes every file in HomeDirectory whose name starts with RF_, trying each up to TryCnt
    ''' times with a busy wait of about WaitMS milliseconds between failed tries. It returns True
    ''' only if no file failed on all its tries, and a TryCnt below 1 skips deletion and returns
    ''' True. A successful delete does not end the try loop; the later tries target a missing file,
    ''' which File.Delete does not treat as an error.
    ''' </summary>
    Public Function CleanDirectory(Optional TryCnt As Integer = 1, Optional WaitMS As Integer = 200) As Boolean
        Dim BrokenCnt As Integer = 0

        For Each I As String In Directory.GetFiles(HomeDirectory)
            If Path.GetFileName(I).StartsWith("RF_") Then
                For J As Integer = 1 To TryCnt
                    Try
                        File.Delete(I)
                    Catch ex As Exception
                        If J < TryCnt Then
                            Dim P1 As New Stopwatch
                            P1.Start()
                            Do : Loop While P1.ElapsedMilliseconds <= WaitMS            ' wait
                            P1.Stop()
                        Else
                            BrokenCnt += 1
                        End If
                    End Try
                Next
            End If
        Next

        If BrokenCnt = 0 Then Return True Else Return False
    End Function


    ''' <summary>
    ''' Writes each entry as a header line &gt;RF_&lt;index&gt; followed by its sequence, plus the
    ''' default structure line for RNAEval and RNAPlot. The index comes from IndexOf, and
    ''' Read_OutputFile uses it, in headers and in .ps file names, to map results back.
    ''' </summary>
    Private Sub Write_ImputFile(ByRef EntryList As List(Of Entry), FoldModule As Executable, ReadPostScript As Boolean)
        Dim SW As New StreamWriter(Path.Combine(Me.HomeDirectory, "RF_In.txt"), False)

        For Each I As Entry In EntryList
            SW.WriteLine(">RF_" & EntryList.IndexOf(I))
            SW.WriteLine(I.Sequence)
            If FoldModule = Executable.RNAEval OrElse FoldModule = Executable.RNAPlot Then SW.WriteLine(I.DefaultFoldString)
        Next
        SW.Close()
    End Sub


    ''' <summary>
    ''' Returns False only when parsing throws; a missing RF_Out.txt still returns True with no
    ''' results added.
    ''' </summary>
    Private Function Read_OutputFile(ByRef EntryList As List(Of Entry), FoldModule As Executable, _
            ReadPostScript As Boolean) As Boolean
        Dim SR As StreamReader = Nothing
        Dim SeqStr, I, Line As String
        Dim ET As Single

        ' Starts as "." rather than Nothing so the loop runs; the first pass takes the Else branch
        ' and reads the file's first line.
        Dim Dot As String = "."
        Dim EP As Entry
        Dim RP As FoldResult
        Dim Ind As Integer

        Try
            ' RNAPlot results are read per entry from RF_<index>_ss.ps, with the structure taken
            ' from DefaultFoldString; an entry without its file gets one result marked not OK.
            If FoldModule = Executable.RNAPlot Then

                For Each EP In EntryList
                    EP.FoldResults.Clear()
                    RP = New FoldResult(EP.DefaultFoldString)
                    EP.FoldResults.Add(RP)

                    I = Path.Combine(Me.HomeDirectory, "RF_" & EntryList.IndexOf(EP) & "_ss.ps")
                    If File.Exists(I) Then
                        RP.ReadPostScriptText(File.ReadAllText(I))
                        RP.AnalysisOK = True
                        EP.AnalysisOK = True
                    Else
                        RP.AnalysisOK = False
                        EP.AnalysisOK = False
                    End If
                Next

                Return True
            End If

            If IO.File.Exists(Path.Combine(Me.HomeDirectory, "RF_Out.txt")) Then

                SR = New StreamReader(Path.Combine(Me.HomeDirectory, "RF_Out.txt"))

                Do While IsNothing(Dot) = False
                    If Dot.StartsWith(">RF_") OrElse Dot.StartsWith("> RF_") Then

                        ' The number after RF_ picks the entry: ">RF_3" splits into ">" and "3",
                        ' so Ind is 3.
                        Ind = Val(Split(Dot, "RF_")(1))
                        EP = EntryList(Ind)

                        ' The line after a header holds the sequence, perhaps followed by more
                        ' text after a space; only its first token is kept, and its length marks
                        ' where each later structure ends.
                        SeqStr = Split(SR.ReadLine, " ", 2)(0)
                        Do
                            ' At end of file the inner loop stops with a structure line in Dot, so
                            ' the outer loop takes the Else branch and exits.
                            If SR.EndOfStream Then Exit Do
                            Dot = SR.ReadLine
                            ' A new header stays in Dot, so the outer loop handles it on its next
                            ' pass without reading another line.
                            If Dot.StartsWith(">RF_") Then Exit Do
                            If Dot.StartsWith("> RF_") Then Exit Do
                            ' Each later line up to the next header is one structure: its first
                            ' SeqStr.Length characters are the dot-bracket string and the rest is
                            ' the energy. For example, with a 7-base sequence, "((...)) (-1.20)"
                            ' gives "((...))" and, once the parentheses are removed, Val(" -1.20")
                            ' = -1.2.
                            Line = Dot.Substring(0, SeqStr.Length)
                            ET = Val(Dot.Substring(SeqStr.Length).Replace("(", "").Replace(")", ""))
                            RP = New FoldResult(Line, ET)

                            ' RNASubopt can give several structures per entry and never reads a
                            ' .ps file; the other modules read RF_<Ind>_ss.ps when asked and when
                            ' the file exists.
                            If FoldModule <> Executable.RNASubopt AndAlso ReadPostScript Then
                                I = Path.Combine(Me.HomeDirectory, "RF_" & Ind & "_ss.ps")
                                If File.Exists(I) Then
                                    RP.ReadPostScriptText(File.ReadAllText(I))
                                End If
                            End If

                            RP.AnalysisOK = True
                            EP.FoldResults.Add(RP)
                        Loop
                        ' An entry is marked OK once its header was found, even if no structure
                        ' line followed; Analyze's list-level check also requires a result.
                        EP.AnalysisOK = True

                    Else
                        If SR.EndOfStream Then Exit Do
                        Dot = SR.ReadLine
                    End If
                Loop

                SR.Close()
            End If
            Return True
        Catch ex As Exception
            ' SR may still be Nothing if the error came before it was opened, and the inner Try
            ' absorbs the resulting exception.
            Try : SR.Close() : Catch : End Try
            Return False
        End Try
    End Function

    Public Class Entry
        Public Sequence, DefaultFoldString, Name As String
        Public AnalysisOK As Boolean = False
        ''' <summary>
        ''' Cleared and refilled by each Analyze run.
        ''' </summary>
        Public FoldResults As New FoldResultList

        Sub New(Sequence As String, Optional DefaultFoldString As String = "")
            Me.Sequence = Sequence
            Me.DefaultFoldString = DefaultFoldString
        End Sub
    End Class

    Public Class EntryList
        Inherits List(Of Entry)
        Public AnalysisOK As Boolean = False

        Public Overloads Function Add(Sequence As String, Optional DefaultFoldstring As String = "") As Entry
            Dim Lp As New Entry(Sequence, DefaultFoldstring)
            MyBase.Add(Lp)
            Return Lp
        End Function

        Public Overloads Sub Add(Item As Entry)
            MyBase.Add(Item)
        End Sub

    End Class

    Public Class FoldResult
        Public FoldString As String
        Public Energy As Single
        Public AnalysisOK As Boolean = False
        Public PS_Coordinates(,) As Object
        Public PS_Pairs(,) As Object

        ''' <summary>
        ''' Takes the blocks between "/coor [" and "] def" and between "/pairs [" and "] def", each
        ''' bound by CRLF, and drops all brackets. It then splits every line at spaces into two
        ''' string columns, so "[12.5 30.1]" becomes "12.5" and "30.1". Both arrays are reset first,
        ''' so empty text leaves them Nothing, and text lacking either block makes the split index
        ''' throw.
        ''' </summary>
        Public Sub ReadPostScriptText(PS_Txt As String)
            PS_Coordinates = Nothing
            PS_Pairs = Nothing

            If PS_Txt = "" Then Exit Sub

            Dim ST As String = Split(PS_Txt, "/coor [" & vbCrLf)(1)
            ST = Split(ST, vbCrLf & "] def")(0)
            Dim SP As String = Split(PS_Txt, "/pairs [" & vbCrLf)(1)
            SP = Split(SP, vbCrLf & "] def")(0)

            ST = ST.Replace("[", "").Replace("]", "")
            SP = SP.Replace("[", "").Replace("]", "")

            Dim ST_Arr = Split(ST, vbCrLf)
            Dim SP_Arr = Split(SP, vbCrLf)

            ' Row 0 holds each line's first value and row 1 its second, with one column per line.
            ReDim PS_Coordinates(1, UBound(ST_Arr))
            ReDim PS_Pairs(1, UBound(SP_Arr))

            For I As Integer = 0 To UBound(ST_Arr)
                PS_Coordinates(0, I) = Split(ST_Arr(I), " ")(0)
                PS_Coordinates(1, I) = Split(ST_Arr(I), " ")(1)
            Next
            For I As Integer = 0 To UBound(SP_Arr)
                PS_Pairs(0, I) = Split(SP_Arr(I), " ")(0)
                PS_Pairs(1, I) = Split(SP_Arr(I), " ")(1)
            Next
        End Sub

        ''' <summary>
        ''' PS text is parsed only when given, so otherwise the coordinate and pair arrays stay
        ''' Nothing.
        ''' </summary>
        Sub New(Optional FoldStr As String = "", Optional Energy As Single = 0.0, Optional PSText As String = "")
            Me.FoldString = FoldStr
            Me.Energy = Energy

            If PSText <> "" Then ReadPostScriptText(PSText)
        End Sub
    End Class

    Public Class FoldResultList
        Inherits List(Of FoldResult)

        ''' <summary>
        ''' Energy here is an Integer widened to Single, so fractional energies need the FoldResult
        ''' overload.
        ''' </summary>
        Public Overloads Function Add(FoldStr As String, Optional Energy As Integer = 0, Optional PSText As String = "") As FoldResult
            Dim LP As New FoldResult(FoldStr, Energy, PSText)
            MyBase.Add(LP)
            Return LP
        End Function

        Public Overloads Sub Add(FoldRes As FoldResult)
            MyBase.Add(FoldRes)
        End Sub


    End Class

End Class
