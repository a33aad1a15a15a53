''' <summary>
''' Runs a batch hairpin analysis over a list of jobs and reports its progress in the main form.
''' Process sets up the shared UI references and separators, then Extract_Sequences writes each
''' input's nucleotides to a work file and estimates how many nucleotides will be folded. ProcessJob
''' then takes each job still marked 0 through a loop of batches: RensaTraJob.AnalyzeWindows folds a
''' batch of windows through RNAFold, and the hairpins it returns are either merged with an
''' identical hairpin from an earlier overlapping window or scored and added as new. When every
''' batch is done, hairpins are sorted, numbered and grouped into main, sub and repeated hairpins,
''' and the result file is written. CurrJob and Progress are shared state that the log, highlight
''' and SetProgress helpers read, so Process must run first.
''' </summary>
Public Class RensaTraAnalyzer

    Public PubReleasee As Boolean = True

    ''' <summary>
    ''' Global analysis limits shared by every job. When BatchSize is 0, ProcessJob picks an
    ''' adaptive batch size instead of a fixed one.
    ''' </summary>
    Public Class RensaTraSettings
        Public noLP As Boolean
        Public MaxScoreLen As Integer
        Public MaxSubLen As Integer
        Public MaxRepLen As Integer
        Public BatchSize As Integer
    End Class

    ''' <summary>
    ''' Tracks nucleotide counts and start time for one job or for the whole run, and derives
    ''' percentages and time estimates from them.
    ''' </summary>
    Public Class RensaTraProgress
        Public CurrTask As String

        Public StartTime As Date

        Public NucsTotal As Integer
        Public NucsProcessed As Integer

        Public Function NucsRemaining()
            NucsRemaining = NucsTotal - NucsProcessed
        End Function

        ''' <summary>
        ''' Both counts are integers, and VB division returns a Double. With NucsTotal 0 the result
        ''' is NaN (0/0) or Infinity, and SetProgress clamps both cases.
        ''' </summary>
        Public Function Prog_PercComplete() As Single
            Prog_PercComplete = NucsProcessed / NucsTotal
        End Function

        Public Function Prog_PercRemaining() As Single
            Prog_PercRemaining = 1.0F - Prog_PercComplete()
        End Function


        Public Function ElapsedTime() As TimeSpan
            ' TotalSeconds is a Double. Passing it to the Integer seconds parameter rounds it to
            ' whole seconds, so 2.4 s shows as 2 s.
            ElapsedTime = New TimeSpan(0, 0, Now.Subtract(StartTime).TotalSeconds)
        End Function

        Public Function RemainingTime() As TimeSpan
            ' Average seconds per nucleotide so far. It needs NucsProcessed > 0, which SetProgress
            ' checks before calling.
            Dim Ls_AverTimeForNuc As Object = ElapsedTime().TotalSeconds / NucsProcessed
            ' Int truncates the estimate. Example: 120 s elapsed for 4000 of 10000 nucleotides
            ' gives 0.03 s each × 6000 remaining = 180 s.
            Dim ReqTime As Integer = Int(NucsRemaining() * Ls_AverTimeForNuc)
            RemainingTime = New TimeSpan(0, 0, ReqTime)
        End Function

        Public Function ETA() As DateTime
            ETA = Now
            ' Estimated finish time: the current clock plus RemainingTime.
            ETA = ETA.Add(RemainingTime())
        End Function
    End Class

    ''' <summary>
    ''' Holds one input file's settings and builds its result file lazily from those fields and the
    ''' extracted sequence.
    ''' </summary>
    Public Class RensaTraJob
        Private VMF_Val As RensaTraFile

        Public RNAFoldApp As RNAFold

        Public WindowCount As Integer
        Public SeqSize As Integer
        Public Index As Integer

        Public Output As RensaTraFile
        Public GeneralSettings As RensaTraSettings
        Public BatchProgress As RensaTraProgress

        Public SeqFilePath As String

        Public CurrTask As String
        Public Status As Byte

        Public Progress As RensaTraProgress
        ''' <summary>
        ''' The lazy build copies the fields as they are at the first read, so later field changes
        ''' reach the file only after a reset.
        ''' </summary>
        Public Property VMF() As RensaTraFile
            Get
                ' The file is built on first read from the current job fields and the sequence
                ' file. GeneralSettings and SeqFilePath must be set by then. Setting Nothing or
                ' calling ResetRensaTraFile makes the next read rebuild it from disk.
                If IsNothing(VMF_Val) Then GetRensaTraFile()
                Return VMF_Val
            End Get
            Set(ByVal Value As RensaTraFile)
                VMF_Val = Value
            End Set
        End Property
        Public SourceFileName As String
        Public SourceFilePath As String
        Public OutputFileName As String
        Public OutputFilePath As String

        Public Configuration As Byte
        Public Orientation As Byte

        Public WindowSize As Integer
        Public StepSize As Integer
        Public MinHPSize As Integer
        Public MaxHPSize As Integer

        Public MinRScore As Integer
        Public MaxRScore As Integer

        Public MinBScore As Integer
        Public MaxBScore As Integer

        Public MinWinCnt As Integer
        Public MaxWinCnt As Integer

        ''' <summary>
        ''' Copies the job's window, hairpin and score limits plus the global settings into a new
        ''' file's properties, then loads the whole sequence text. GeneralSettings must not be
        ''' Nothing.
        ''' </summary>
        Private Sub GetRensaTraFile()

            VMF_Val = New RensaTraFile()
            VMF_Val.RensaTraFilePath = OutputFilePath

            VMF_Val.Name = OutputFileName
            VMF_Val.SourceFilePath = SourceFilePath
            VMF_Val.SourceFileName = SourceFileName

            VMF_Val.Properties.Orientation = Orientation
            VMF_Val.Properties.Configuration = Configuration

            VMF_Val.Properties.WindowSize = WindowSize
            VMF_Val.Properties.StepSize = StepSize
            VMF_Val.Properties.MinHPSize = MinHPSize
            VMF_Val.Properties.MaxHPSize = MaxHPSize

            VMF_Val.Properties.MinBScore = MinBScore
            VMF_Val.Properties.MaxBScore = MaxBScore

            VMF_Val.Properties.MinRScore = MinRScore
            VMF_Val.Properties.MaxRScore = MaxRScore

            VMF_Val.Properties.noLP = GeneralSettings.noLP
            VMF_Val.Properties.MaxScoreLen = GeneralSettings.MaxScoreLen
            VMF_Val.Properties.MaxSubLen = GeneralSettings.MaxSubLen
            VMF_Val.Properties.MaxRepLen = GeneralSettings.MaxRepLen

            ' SeqFilePath is assigned during extraction, and the whole work file becomes the
            ' sequence.
            SR1 = New IO.StreamReader(SeqFilePath)
            VMF_Val.Properties.Sequence = SR1.ReadToEnd()
            SR1.Close()

        End Sub

        Public Sub ResetRensaTraFile()
            VMF_Val = Nothing
        End Sub

        ''' <summary>
        ''' A 0 limit means the filter is off, so it is printed as "Any"; for example MaxHPSize 0
        ''' prints "Any" and 40 prints "40".
        ''' </summary>
        Public Function ToText(ByVal DatObj As Integer) As String
            If DatObj = 0 Then Return "Any"
            Return DatObj.ToString()
        End Function

        ''' <summary>
        ''' Status codes used throughout the analyzer: 0 not yet analyzed, 1 finished, 2 failed.
        ''' </summary>
        Public Function StatusText() As String
            If Status = CByte(0) Then Return "New"
            If Status = CByte(1) Then Return "Done"
            If Status = CByte(2) Then Return "Error"
        End Function

        Public Function ConfText() As String
            If Configuration = CByte(0) Then Return "Linear"
            If Configuration = CByte(1) Then Return "Circular"
        End Function

        Public Function OrientText() As String
            If Orientation = CByte(0) Then Return "Direct"
            If Orientation = CByte(1) Then Return "Reverse"
            If Orientation = CByte(2) Then Return "Both"
        End Function

        ''' <summary>
        ''' Builds the multi-line settings summary written to the log before each job. Leader is
        ''' prefixed to every line. TCSetting True replaces the four hairpin/score filter lines with
        ''' one note.
        ''' </summary>
        Public Function GetSettingsBlock(Optional ByVal Leader As String = "", Optional ByVal TCSetting As Boolean = False)
            GetSettingsBlock = ""
            GetSettingsBlock &= Leader & "Input File:" & vbTab & SourceFileName & vbCrLf
            GetSettingsBlock &= Leader & "Output File:" & vbTab & OutputFileName & vbCrLf
            GetSettingsBlock &= Leader & "Sequence Size:" & vbTab & SeqSize & " Nucleotides" & vbCrLf
            GetSettingsBlock &= Leader & "Configuration:" & vbTab & ConfText() & vbCrLf
            GetSettingsBlock &= Leader & "Orientation:" & vbTab & OrientText() & vbCrLf
            GetSettingsBlock &= Leader & "Window Size:" & vbTab & WindowSize & vbCrLf
            GetSettingsBlock &= Leader & "Step Size:" & vbTab & StepSize & vbCrLf
            If TCSetting = False Then
                GetSettingsBlock &= Leader & "Min. HP Length:" & ToText(MinHPSize) & vbCrLf
                GetSettingsBlock &= Leader & "Max. HP Length:" & ToText(MaxHPSize) & vbCrLf
                GetSettingsBlock &= Leader & "Min.Bas.Score:" & ToText(MinBScore) & vbCrLf
                GetSettingsBlock &= Leader & "Min.Ref.Score:" & ToText(MinRScore) & vbCrLf
            Else
                GetSettingsBlock &= Leader & "Using TC Format Settings."
            End If
        End Function

        ''' <summary>
        ''' Folds windows StartWindow..EndWindow (1-based, inclusive) and returns an array whose
        ''' index 0 belongs to StartWindow. Each slot holds that window's hairpins from the first
        ''' fold result. If a window has no fold result, its slot stays Nothing. If RNAFold reports
        ''' failure, the whole result is Nothing.
        ''' </summary>
        Public Function AnalyzeWindows(ByVal StartWindow As Integer, ByVal EndWindow As Integer, ByVal WindOrient As Byte)
            Dim CurrWindow As RensaTraFile.Window

            Call FoldWindows(StartWindow, EndWindow, WindOrient)

            If RNAFoldApp.Entries.AnalysisOK Then
                ' VB array bounds are inclusive, so windows 11..20 give slots 0..9.
                Dim WindowResults(EndWindow - StartWindow) As Object
                For Cnt1 = 0 To RNAFoldApp.Entries.Count - 1
                    ' Entries were added in window order by FoldWindows, so entry Cnt1 is window
                    ' number StartWindow + Cnt1, stored at list index StartWindow + Cnt1 - 1.
                    CurrWindow = VMF.Windows(StartWindow + Cnt1 - 1)
                    If RNAFoldApp.Entries(Cnt1).FoldResults.Count > 0 Then
                        WindowResults(Cnt1) = CurrWindow.GetHairpins(WindOrient, RNAFoldApp.Entries(Cnt1).FoldResults(0).FoldString, True)
                    End If
                Next
                AnalyzeWindows = WindowResults
            Else
                AnalyzeWindows = Nothing
            End If
        End Function


        ''' <summary>
        ''' Replaces RNAFold's entry list with one sequence per window in the given orientation,
        ''' runs the fold, and returns the entries. Window numbers are 1-based while the Windows
        ''' list is 0-based.
        ''' </summary>
        Public Function FoldWindows(ByVal StartWindow As Integer, ByVal EndWindow As Integer, ByVal WindOrient As Byte) As RNAFold.EntryList

            RNAFoldApp.Entries.Clear()

            For Cnt = StartWindow To EndWindow
                RNAFoldApp.Entries.Add(VMF.Windows(Cnt - 1).GetSequence(WindOrient), "")
            Next

            RNAFoldApp.Analyze()
            FoldWindows = RNAFoldApp.Entries

        End Function

        ''' <summary>
        ''' MemberwiseClone is shallow, so the copy shares the same file, RNAFold, settings and
        ''' progress objects.
        ''' </summary>
        Public Function Clone()
            Clone = MyBase.MemberwiseClone()
        End Function
    End Class

    ''' <summary>
    ''' Assigned at the start of Process. ClearLog, AppendToLog, SetProgress and the abort/error
    ''' handlers rely on them, so those helpers need Process to have run first.
    ''' </summary>
    Private MF As Form1
    Private LV As ListView
    Private Log As TextBox

    Public RNAFoldApp As RNAFold

    ''' <summary>
    ''' Kept in list-view order. Extract_Sequences reads item i as Jobs(i - 1), so the two must stay
    ''' aligned.
    ''' </summary>
    Public Jobs As New ArrayList
    ''' <summary>
    ''' Cursor to the job being worked on, shared by ProcessJob, SetProgress and
    ''' HighlightListViewItem.
    ''' </summary>
    Public CurrJob As Job

    Public Settings As RensaTraSettings
    ''' <summary>
    ''' Run-wide progress. Extraction sums every job's estimated nucleotide count into NucsTotal,
    ''' and ProcessJob adds to NucsProcessed after each batch.
    ''' </summary>
    Public Progress As RensaTraProgress
    Public TotalNucs As Integer

    Public LeaderTab As String
    Public LineSep As String
    Public DivLine As String

    ''' <summary>
    ''' Stored in every written result file next to the program version.
    ''' </summary>
    Public ScorAlgVersion As Single = 1.4
    Public RNAFoldWorkDir As String

    Public Sub New(ByVal RNAFoldDir As String)
        RNAFoldApp = New RNAFold(RNAFoldDir)
    End Sub

    Public Sub ClearLog()
        ' When called from a worker thread, the call is re-run on the form's thread and the worker
        ' returns at once.
        If MainForm.InvokeRequired Then MainForm.Invoke(New MethodInvoker(AddressOf ClearLog)) : Exit Sub
        Log.Clear()
    End Sub

    Public Sub AppendToLog(ByVal AppendTxt As String)
        ' Marshals to the UI thread with the text. The control is then rewritten with the whole
        ' log plus the new text, and the empty AppendText moves the caret to the end so
        ' ScrollToCaret shows the newest line.
        If MainForm.InvokeRequired Then MainForm.Invoke(New Action(Of String)(AddressOf AppendToLog), AppendTxt) : Exit Sub
        Dim TmpText As String = Log.Text
        TmpText &= AppendTxt
        Log.Text = TmpText
        Log.AppendText("")
        Log.ScrollToCaret()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Builds one log line from comma-separated layout codes placed before and after the text: LF
    ''' newline, LS blank-line separator, DL divider, LT leader tabs. Unknown codes are ignored, so
    ''' "LF,DL" emits a newline then the divider.
    ''' </summary>
    Public Sub LogEntry(Optional ByVal LogText As String = "", Optional ByVal PrecLines As String = "", Optional ByVal AppLines As String = "")
        If MainForm.InvokeRequired Then MainForm.Invoke(New Action(Of String, String, String)(AddressOf LogEntry), LogText, PrecLines, AppLines) : Exit Sub
        Dim LineSpecArr As Object
        Dim CurrStr1 As String

        If PrecLines <> "" Then
            LineSpecArr = Split(PrecLines, ",")
            For Cnt1 = 0 To UBound(LineSpecArr)
                If LineSpecArr(Cnt1) = "LF" Then
                    CurrStr1 &= vbCrLf
                ElseIf LineSpecArr(Cnt1) = "LS" Then
                    CurrStr1 &= LineSep
                ElseIf LineSpecArr(Cnt1) = "DL" Then
                    CurrStr1 &= DivLine
                ElseIf LineSpecArr(Cnt1) = "LT" Then
                    CurrStr1 &= LeaderTab
                End If
            Next
        End If

        CurrStr1 &= LogText

        If AppLines <> "" Then
            LineSpecArr = Split(AppLines, ",")
            For Cnt1 = 0 To UBound(LineSpecArr)
                If LineSpecArr(Cnt1) = "LF" Then
                    CurrStr1 &= vbCrLf
                ElseIf LineSpecArr(Cnt1) = "LS" Then
                    CurrStr1 &= LineSep
                ElseIf LineSpecArr(Cnt1) = "DL" Then
                    CurrStr1 &= DivLine
                ElseIf LineSpecArr(Cnt1) = "LT" Then
                    CurrStr1 &= LeaderTab
                End If
            Next
        End If

        MainForm.TextBox_Prog.AppendText(CurrStr1)
        ScrollLog()
    End Sub

    ''' <summary>
    ''' Moves the caret to the end of the progress text box so the newest text is visible, then lets
    ''' the UI repaint.
    ''' </summary>
    Public Function ScrollLog()
        MainForm.TextBox_Prog.SelectionStart = MainForm.TextBox_Prog.Text.Length
        MainForm.TextBox_Prog.ScrollToCaret()
        Application.DoEvents()
    End Function

    ''' <summary>
    ''' First pass of a run. For each listed job it writes the sequence to a numbered work file,
    ''' records SeqSize, and estimates how many nucleotides the folding will cover. The estimate
    ''' becomes the job's NucsTotal and is summed into the run's Progress.NucsTotal. Jobs already
    ''' done are skipped, and missing or empty inputs are marked 2.
    ''' </summary>
    Public Sub Extract_Sequences()
        Dim FileIndex As Integer
        Dim JobResult As Object
        Dim AnalysisTimeString As Object
        Dim ET As TimeSpan
        Dim StartTime As Date
        Dim WorkDir As String

        TotalNucs = 0

        ' Stale work files from an earlier run are deleted first. Any failure here, such as a
        ' missing folder, is swallowed.
        WorkDir = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles\SeqFiles")
        Try
            For Each File_ In System.IO.Directory.GetFiles(WorkDir)
                System.IO.File.Delete(File_)
            Next
        Catch ex As Exception
        End Try

        Dim LV As ListView = MainForm.ListView1
        StartTime = Now
        Progress.NucsTotal = 0

        For FileIndex = 1 To LV.Items.Count
            CurrJob = Jobs(FileIndex - 1)

            HighlightListViewItem()

            MainForm.Label_CurrTask.Text = "Extracting Nucleotide Sequences...File " & FileIndex & "/" & LV.Items.Count
            MainForm.ProgressBar_Task.Value = Math.Round(FileIndex / LV.Items.Count * 100, 0)
            MainForm.Label_FileProgress.Text = Math.Round(FileIndex / LV.Items.Count * 100, 1) & "% complete"
            Application.DoEvents()

            ' A job with status 1 is not extracted again and keeps its earlier result.
            If CurrJob.Status.Value = 1 Then
                LogEntry(Now & vbTab & "Skipped File " & FileIndex & "/" & Jobs.Count & ": File Already Processed" & LineSep)

            ElseIf Not IO.File.Exists(CurrJob.InpFilePath.Value) Then
                LogEntry(Now & vbTab & "Skipped File " & FileIndex & "/" & Jobs.Count & ": Error, File Not Found" & LineSep)
                CurrJob.Status.Value = 2

            Else
                ' The file name follows the list position, so the third item writes Seq3.seq.
                CurrJob.SeqFilePath = System.IO.Path.Combine(WorkDir, "Seq" & FileIndex & ".seq")
                JobResult = SeqFile_Extract(CurrJob.InpFilePath.Value, CurrJob.SeqFilePath)

                If IsNothing(JobResult) Then
                    LogEntry(Now & vbTab & "Skipped File " & FileIndex & "/" & Jobs.Count & ": Error, File Contains No Data" & LineSep)
                    CurrJob.Status.Value = 2

                Else
                    ' Element 0 of the extraction result is the nucleotide count, and element 2 is
                    ' logged as the detected file format.
                    CurrJob.SeqSize = JobResult(0)
                    LogEntry(Now & vbTab & "File " & FileIndex & "/" & Jobs.Count & ":  " & System.IO.Path.GetFileName(CurrJob.InpFilePath.Value) & vbCrLf)
                    LogEntry(LeaderTab & "File Format: " & JobResult(2) & vbCrLf)
                    LogEntry(LeaderTab & "Extracted " & JobResult(0) & " Nucleotides" & LineSep)
                    TotalNucs += JobResult(0)

                    CurrJob.WindowCount = 0
                    Dim NucsRequired_ = 0
                    Dim NucsOfWindowStart As Integer = 0
                    Dim NucsOfWindowEnd As Integer = 0

                    ' Counts windows and the nucleotides they cover. Linear example: SeqSize 1000,
                    ' WinSize 300, StepSize 100. Windows start at 1, 101, …, 901, and the start
                    ' 1001 stops the loop because it is over 950. The first eight windows count
                    ' 300 each (2400), the window at 801 counts 199, and the one at 901 counts 99,
                    ' so the total is 2698.
                    Do
                        CurrJob.WindowCount += 1
                        If CurrJob.Config.Value = 0 Then
                            NucsOfWindowStart = (CurrJob.WindowCount - 1) * CurrJob.StepSize.Value + 1
                            NucsOfWindowEnd = (CurrJob.WindowCount - 1) * CurrJob.StepSize.Value + CurrJob.WinSize.Value

                            ' In a linear sequence no window may start in the last 50 nucleotides.
                            If NucsOfWindowStart > (CurrJob.SeqSize - 50) Then
                                Exit Do
                            End If

                            If NucsOfWindowEnd > CurrJob.SeqSize Then
                                ' A window that runs past the end of a linear sequence counts only
                                ' the part inside it.
                                NucsRequired_ += CurrJob.SeqSize - NucsOfWindowStart
                            Else
                                NucsRequired_ += CurrJob.WinSize.Value
                            End If
                        ElseIf CurrJob.Config.Value = 1 Then
                            ' Circular windows wrap around the end, so every window that starts
                            ' inside the sequence counts its full size. The example above gives 10
                            ' × 300 = 3000.
                            If ((CurrJob.WindowCount - 1) * CurrJob.StepSize.Value + 1) > CurrJob.SeqSize Then
                                Exit Do
                            End If
                            NucsRequired_ += CurrJob.WinSize.Value
                        End If
                    Loop

                    ' Both orientations fold every window twice, matching ProcessJob's
                    ' direct-then-reverse passes.
                    If CurrJob.Orient.Value = 2 Then
                        NucsRequired_ *= 2
                    End If

                    CurrJob.Progress = New RensaTraProgress()
                    CurrJob.Progress.NucsTotal = NucsRequired_
                    Progress.NucsTotal += NucsRequired_

                End If
            End If
        Next

        ' Hours excludes whole days, and Round on these integers changes nothing.
        ET = Date.Now.Subtract(StartTime)
        AnalysisTimeString = Math.Round(ET.Hours, 0) & " hours, " & Math.Round(ET.Minutes, 0) & " minutes, " & Math.Round(ET.Seconds, 0) & " seconds"
        LogEntry(Now & vbTab & "Done extracting, extracted " & TotalNucs & " Nucleotides total" & vbCrLf & LeaderTab & "Total time required: " & AnalysisTimeString & LineSep & DivLine & LineSep)

        MainForm.Label_CurrTask.Text = ""
        MainForm.ProgressBar_Task.Value = 0
        MainForm.Label_FileProgress.Text = ""
    End Sub


    ''' <summary>
    ''' Entry point for a run. It binds the form controls, logs the settings, extracts every
    ''' sequence, then analyzes each job according to its status. Progress.StartTime is set before
    ''' extraction, so extraction time counts toward the run's elapsed time.
    ''' </summary>
    Public Sub Process()
        Dim TimeSpanString As String
        Dim AnalysisTimeSpan As TimeSpan
        Dim CurrFile As String

        LV = MainForm.ListView1
        Log = MainForm.TextBox_Prog
        MF = MainForm

        LeaderTab = vbTab & vbTab & vbTab
        LineSep = vbCrLf & vbCrLf
        ' PadLeft widens the single dash to 99 dashes, which form the divider line.
        DivLine = "-"
        DivLine = DivLine.PadLeft(99, "-")

        ClearLog()
        Progress = New RensaTraProgress()
        Progress.StartTime = Now
        AppendToLog(Progress.StartTime & vbTab & "rensaTra Analysis started with Settings:" & LineSep)
        AppendToLog(LeaderTab & "Max.Seg. Score:" & vbTab & vbTab & Settings.MaxScoreLen & vbCrLf)
        AppendToLog(LeaderTab & "Max.Seg. RHP Assign.:" & vbTab & Settings.MaxRepLen & vbCrLf)
        AppendToLog(LeaderTab & "Max.Seg. SHP Assign.:" & vbTab & Settings.MaxSubLen & LineSep & DivLine & LineSep)

        Extract_Sequences()

        For Each JobObj In Jobs
            CurrJob = JobObj
            ' A pink background marks the job being worked on, and it replaces any earlier
            ' highlight.
            HighlightListViewItem(, Color.Pink)

            If CurrJob.Status.Value = 0 Then
                ' Any exception from ProcessJob, including a user abort of RNAFold, is logged and
                ' shown as Error. The loop then moves on to the next job.
                Try
                    ProcessJob()
                Catch ex As Exception
                    AppendToLog(Now & vbTab & "Aborted Analysis of File " & CurrJob.Index + 1 & "/" & Jobs.Count & ": Error During Analysis" & LineSep & DivLine & LineSep)
                    LV.Items(CurrJob.Index).SubItems(1).Text = "Error"
                End Try

            ElseIf CurrJob.Status.Value = 1 Then
                AppendToLog(Now & vbTab & "Skipped File " & CurrJob.Index + 1 & "/" & Jobs.Count & ": File Already Processed" & LineSep & DivLine & LineSep)

            ElseIf CurrJob.Status.Value = 2 Then
                AppendToLog(Now & vbTab & "Skipped File " & CurrJob.Index + 1 & "/" & Jobs.Count & ": Error Reading File" & LineSep & DivLine & LineSep)
                LV.Items(CurrJob.Index).SubItems(1).Text = "Error"

            End If

            ' The flag is checked only between jobs, so the running job always completes first. It
            ' is cleared so the next run is not aborted at once. On this path the work files are
            ' left in place.
            If Abort_AfterCurrentJob = True Then
                Abort_AfterCurrentJob = False
                AnalysisTimeSpan = New TimeSpan
                AnalysisTimeSpan = Date.Now.Subtract(Progress.StartTime)
                AppendToLog(Now & vbTab & "rensaTra Analysis was aborted." & vbCrLf)
                TimeSpanString = Math.Round(AnalysisTimeSpan.Hours, 0) & " hours, " & Math.Round(AnalysisTimeSpan.Minutes, 0) & " minutes, " & Math.Round(AnalysisTimeSpan.Seconds, 0) & " seconds"
                AppendToLog(LeaderTab & "Total Time Required: " & TimeSpanString)
                ResetListViewItems()
                Exit Sub
            End If
        Next

        Try
            ' Work files are removed only after a complete run, and any errors are ignored.
            For Each CurrFile In System.IO.Directory.GetFiles(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles\SeqFiles"))
                System.IO.File.Delete(CurrFile)
            Next
        Catch ex As Exception
        End Try

        AnalysisTimeSpan = New TimeSpan
        AnalysisTimeSpan = Date.Now.Subtract(Progress.StartTime)
        AppendToLog(Now & vbTab & "rensaTra Analysis Finished" & vbCrLf)
        TimeSpanString = Math.Round(AnalysisTimeSpan.Hours, 0) & " hours, " & Math.Round(AnalysisTimeSpan.Minutes, 0) & " minutes, " & Math.Round(AnalysisTimeSpan.Seconds, 0) & " seconds"
        AppendToLog(LeaderTab & "Total Time Required: " & TimeSpanString)
        ResetListViewItems()
    End Sub

    ''' <summary>
    ''' Analyzes CurrJob in full: fold all windows in batches, merge or add hairpins, sort and
    ''' number them, classify sub and repeated hairpins, then write the result file and mark the job
    ''' 1. It expects Extract_Sequences to have set SeqFilePath and Progress for this job.
    ''' </summary>
    Public Sub ProcessJob()
        Dim ThisJob As Job = CurrJob
        Dim HP1, HP2 As RensaTraFile.Hairpin
        Dim RefWindHP() As RensaTraFile.Hairpin

        Dim HPIndex As Integer
        Dim CurrHairpin As RensaTraFile.Hairpin

        Dim WinStartPos As Integer
        Dim WinEndPos As Integer

        Dim WinIndex As Integer
        Dim RefWindIndex As Integer
        Dim SearchRes As Object
        Dim RefHPObj As Object
        Dim WindHP As RensaTraFile.Hairpin()
        Dim SearchWindow As RensaTraFile.Window
        Dim WindOrient As Byte

        Dim BatchStartTime As DateTime
        Dim BatchTimeSpan As TimeSpan
        Dim AnalysisTimeString As String

        Dim MainHPDirCount As Integer
        Dim MainHPRevCount As Integer

        Dim CurrentFileIndex = CurrJob.Index + 1
        Dim CurrentJobIndex = CurrJob.Index()
        Dim AnalysisTimeSpan As New TimeSpan
        ' Clearing the cached file forces the VMF getter to rebuild it from the current settings
        ' and the work file.
        ThisJob.VMF = Nothing
        Dim CurrFile As RensaTraFile = ThisJob.VMF

        CurrJob.Progress.StartTime = Now
        CurrJob.Progress.CurrTask = "Analyzing File " & CurrentFileIndex & "/" & Jobs.Count
        SetProgress()

        AppendToLog(Now & vbTab & "Started Analysis of File " & CurrentFileIndex & "/" & Jobs.Count & LineSep)
        AppendToLog(CurrJob.GetSettingsBlock(LeaderTab, False) & vbCrLf & LineSep)

        Dim WinSearchSize As Integer
        Dim WinIndexList As Object
        Dim NewHairpin As RensaTraFile.Hairpin

        WinStartPos = 1

        'Set the search orientation. When analyzing 'BOTH' orientations, the orientation Direct is analyzed first, then Reverse.
        WindOrient = ThisJob.Orient.Value
        If WindOrient = 2 Then WindOrient = 0

        ' Windows are numbered 1 to this count.
        WinIndexList = CurrFile.WindowsCount()
        Dim HPCount(1) As Integer
        Dim LastNucs As Double = 0
        Dim NucCount_Pos As Integer

        'Here we fold a subarray (of size WinSearchSize) of windows
        'Then we search in that subarray for hairpins that are synonymous with ones already found

        AppendToLog(Now & vbTab & "Started Searching for Hairpins... " & vbCrLf)

        ' A BatchSize of 0 starts at 10 windows and lets the adaptive block below resize later
        ' batches.
        WinSearchSize = Settings.BatchSize
        If WinSearchSize = 0 Then WinSearchSize = 10

        Do
            ' The last batch is cut to the window count. With 95 windows, size 10 and start 91,
            ' the end becomes 95 instead of 100.
            WinEndPos = WinStartPos + WinSearchSize - 1
            If WinEndPos > WinIndexList Then WinEndPos = WinIndexList
            BatchStartTime = Now

            'If the search has to be aborted because of an error, ask the user
            Do
                Try
                    'NOTE: Keep in mind, the method AnalyzeWindows returns an array with HP-Results starting at index zero, not WinStartPos
                    SearchRes = ThisJob.AnalyzeWindows(WinStartPos, WinEndPos, WindOrient)
                Catch ex As Exception
                    ' Only errors carrying this exact message reach the dialog. Any other
                    ' exception is rethrown to Process, which ends this job.
                    If ex.Message = "RNAFold Error" Then
                        ' The message box is opened on the UI thread through Invoke, and its
                        ' answer is returned to this worker.
                        Dim MsgBoxRes = MainForm.Invoke(New Func(Of Object, MsgBoxStyle, Object, MsgBoxResult)(AddressOf MsgBox), "A problem occured while executing RNAFold." & vbCrLf & "Please choose how to proceed.", MsgBoxStyle.AbortRetryIgnore, Nothing)
                        If MsgBoxRes = vbAbort Then
                            Throw New Exception("RNAFold was aborted")
                        ElseIf MsgBoxRes = vbRetry Then
                            ' Re-folds the same batch with the same window range and orientation.
                            Continue Do
                        ElseIf MsgBoxRes = vbIgnore Then
                            MsgBoxRes = MainForm.Invoke(New Func(Of Object, MsgBoxStyle, Object, MsgBoxResult)(AddressOf MsgBox), "Ignoring an error might result in an inaccurate prediction." & vbCrLf & "Please confirm your choice.", MsgBoxStyle.AbortRetryIgnore, Nothing)
                            If MsgBoxRes = vbAbort Then
                                Throw New Exception("RNAFold was aborted")
                            ElseIf MsgBoxRes = vbRetry Then
                                Continue Do
                            ElseIf MsgBoxRes = vbIgnore Then
                                ' An array of Nothing entries sized to the batch lets the loop
                                ' below skip every window in it while still counting their
                                ' nucleotides as processed.
                                SearchRes = Nothing
                                ReDim SearchRes(WinEndPos - WinStartPos)
                            End If
                        End If
                    Else
                        Throw
                    End If
                End Try
                Exit Do
            Loop

            ' Measures only the folding part of the batch, rounded to whole seconds. The adaptive
            ' sizing below reads it.
            BatchTimeSpan = New TimeSpan(0, 0, Now.Subtract(BatchStartTime).TotalSeconds)
            LastNucs = 0

            For WinIndex = WinStartPos To WinEndPos
                SearchWindow = CurrFile.Windows(WinIndex - 1)
                ' SearchRes starts at index 0 for WinStartPos, so window 23 in a batch starting at
                ' 21 reads slot 2.
                WindHP = SearchRes(WinIndex - WinStartPos)
                ' Progress counts each window's full size even if it yields no hairpins.
                LastNucs += SearchWindow.Size()


                If Not IsNothing(WindHP) Then

                    'The current batchSize has been re-folded. 
                    'For each window in the batch, each hairpin have to be searched in the ref-window set (from top to Idx 0), 


                    For Each HHP In WindHP
                        ' A MaxHPSize of 0 means no upper limit, while MinHPSize 0 lets every size
                        ' through.
                        If HHP.Size < ThisJob.MinHPSize.Value Then Continue For
                        If ThisJob.MaxHPSize.Value <> 0 Then
                            If HHP.Size > ThisJob.MaxHPSize.Value Then Continue For
                        End If

                        Dim RefHP As RensaTraFile.Hairpin = Nothing
                        NucCount_Pos = HHP.StartPos
                        Dim NucCount_End = HHP.EndPos

                        'Correct for absolute positions (1 = sequence start)
                        If NucCount_Pos > CurrFile.SequenceSize Then NucCount_Pos -= CurrFile.SequenceSize
                        If NucCount_End > CurrFile.SequenceSize Then NucCount_End -= CurrFile.SequenceSize

                        ' Looks back through earlier windows, nearest first, for the same hairpin
                        ' already recorded with this orientation.
                        For RefWindIndex = WinIndex - 1 To 1 Step -1

                            ' Windows are scanned with falling start positions. Once a window ends
                            ' before the hairpin ends, no earlier window can contain it. Example:
                            ' WindowSize 300, a window at 501 ends at 800, so a hairpin ending at
                            ' 820 stops the scan.
                            If CurrFile.Windows(RefWindIndex - 1).StartPos + CurrFile.Properties.WindowSize - 1 < NucCount_End Then Exit For
                            RefWindHP = CurrFile.Windows(RefWindIndex - 1).Hairpins(WindOrient)

                            If Not IsNothing(RefWindHP) Then
                                For Each CompHP In RefWindHP
                                    'If CompHP is synonymous with HHP then 
                                    If CompHP.StartPos_Abs = NucCount_Pos Then
                                        If CompHP.FoldString = HHP.FoldString Then
                                            RefHP = CompHP
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        Next

                        If RefHPObj = Nothing Then
                            If NucCount_Pos > CurrFile.SequenceSize AndAlso NucCount_End > CurrFile.SequenceSize Then
                                RefWindIndex = 0
                                Do While CurrFile.Windows(RefWindIndex).StartPos <= NucCount_Pos
                                    RefWindHP = CurrFile.Windows(RefWindIndex).Hairpins(WindOrient)
                                    If Not IsNothing(RefWindHP) Then
                                        For Each CompHP In RefWindHP
                                            'If CompHP is synonymous with HHP then 
                                            If CompHP.StartPos_Abs = NucCount_Pos Then
                                                If CompHP.FoldString = HHP.FoldString Then
                                                    RefHP = CompHP
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                    RefWindIndex += 1
                                Loop
                            End If
                        End If

                        ' No earlier copy exists, so the hairpin is scored against the file's
                        ' settings and kept only if it passes the score filter.
                        If IsNothing(RefHP) Then

                            'Calculate scores for the HHP
                            HHP.OwnerProperties = CurrFile.Properties
                            HHP.SetCompData()
                            HHP.BasScore = CalcBaseScore(HHP)
                            ' The reference score is the base score scaled by the factor
                            ' CalcRefScore returns.
                            HHP.RefScore = HHP.BasScore * CalcRefScore(HHP, 1)

                            'If Minimum RefScore is set, compare and add if high enough
                            If CurrFile.Properties.MinRScore <> 0 Then
                                If HHP.RefScore < CurrFile.Properties.MinRScore Then Continue For

                                'Otherwise skip HHPs with a negative refscore
                            ElseIf HHP.RefScore < 0 Then
                                Continue For
                            End If

                            ' The file stores a clone, and its window list restarts with one slot
                            ' that is filled below.
                            NewHairpin = CurrFile.AddHairpin(DirectCast(HHP.Clone(), HairpinFile.Hairpin))
                            ReDim NewHairpin.Windows(0)

                            ' Counts only new hairpins per orientation, not repeat sightings in
                            ' later windows.
                            HPCount(WindOrient) += 1
                        Else
                            NewHairpin = RefHP
                            ' An existing hairpin grows its window list by one slot, so it ends up
                            ' listing every window it appears in.
                            ReDim Preserve NewHairpin.Windows(UBound(NewHairpin.Windows) + 1)
                        End If

                        'The sequential position of the window that contains or contained the HP have to be entered
                        'Then the HP is added to the window.
                        NewHairpin.Windows(UBound(NewHairpin.Windows)) = SearchWindow.Number
                        SearchWindow.AddHairpin(NewHairpin)

                    Next
                End If

            Next

            'Here we end the current main loop and all the hairpins in the current window/batchsize have been analyzed
            ThisJob.Progress.NucsProcessed += LastNucs
            ' Job and run progress advance by the same amount. With both orientations each pass
            ' adds its own share, which matches the doubled estimate.
            Progress.NucsProcessed += LastNucs
            SetProgress()

            'Repeat for both directions
            If (ThisJob.Orient.Value = 2) Then
                ' In Both mode the direct pass jumps back with the same WinStartPos so the batch
                ' is re-folded in reverse. Only after the reverse pass does orientation return to
                ' direct and the window pointer advance. That also means batch resizing uses the
                ' reverse pass's time.
                If WindOrient = 0 Then
                    WindOrient = 1
                    Continue Do
                ElseIf WindOrient = 1 Then
                    WindOrient = 0
                End If
            End If

            'Check the timespan to estimate the optimum size for the next search
            WinStartPos = WinEndPos + 1
            If WinStartPos > WinIndexList Then Exit Do

            ' With BatchSize 0 the batch size adapts between 10 and 200 windows. BatchTimeSpan
            ' holds whole seconds because TotalSeconds was rounded at creation, so 0.6 s counts as
            ' 1. TotalSeconds covers the whole span, minutes included. Examples: under 1 s adds 50, 1
            ' s adds 20, 2 s adds 10. Exactly 3 s changes nothing. 4 or 5 s subtracts 10, and over
            ' 5 s subtracts 50.
            If Settings.BatchSize = 0 Then
                If (WinSearchSize < 200) AndAlso (BatchTimeSpan.TotalSeconds < 3) Then
                    If BatchTimeSpan.TotalSeconds < 1 Then
                        WinSearchSize += 50
                    ElseIf BatchTimeSpan.TotalSeconds < 2 Then
                        WinSearchSize += 20
                    Else
                        WinSearchSize += 10
                    End If
                    If WinSearchSize > 200 Then WinSearchSize = 200
                ElseIf (WinSearchSize > 10) AndAlso (BatchTimeSpan.TotalSeconds > 3) Then
                    If BatchTimeSpan.TotalSeconds > 5 Then
                        WinSearchSize -= 50
                    ElseIf BatchTimeSpan.TotalSeconds > 3 Then
                        WinSearchSize -= 10
                    End If
                    If WinSearchSize < 10 Then WinSearchSize = 10
                End If
            End If
        Loop

        'All HPs have been detected, so now they have to be sorted and indexed
        CurrFile.SortHairpins()

        'The following code iterates through the hairpins and sets their index number
        For HPIndex = 0 To CurrFile.HairpinCount - 1
            CurrHairpin = CurrFile.Hairpins(HPIndex)
            CurrHairpin.Number = HPIndex + 1
        Next

        AppendToLog(Now & vbTab & "Done Searching for Hairpins... " & vbCrLf)
        AppendToLog(LeaderTab & "  Found " & CurrFile.HairpinCount & " Hairpins Total, " & vbCrLf)
        AppendToLog(LeaderTab & "  Found " & HPCount(0) & " Hairpins in Direct Orientation, " & vbCrLf)
        AppendToLog(LeaderTab & "  Found " & HPCount(1) & " Hairpins in Reverse Orientation, " & LineSep)

        Dim SubHPDirCount As Integer = 0
        Dim SubHPRevCount As Integer = 0

        Dim RepHPDirCount As Integer = 0
        Dim RepHPRevCount As Integer = 0

        AppendToLog(Now & vbTab & "Started Searching for Repeated/Sub Hairpins... " & vbCrLf)

        ' Pairwise classification over the sorted list: each hairpin is compared only with those
        ' after it, so the earlier one becomes the parent. Hairpins that fail the score filter
        ' take no part.
        If Not IsNothing(CurrFile.Hairpins) Then
            For HPIndex1 = 0 To UBound(CurrFile.Hairpins)

                'Compare each HP to all other HPs to find subHPs and repHPs, but the folloing conditions have to be met.
                HP1 = CurrFile.Hairpins(HPIndex1)
                If HP1.ScoreFiltPass = False Then Continue For

                ' An unnamed hairpin is a main one. Direct mains are named MD1, MD2, … and reverse
                ' mains MR1, MR2, …. A hairpin already named as a sub or repeat keeps its name.
                If HP1.Name = "" Then
                    'HP1 is "MM", not MS or RS
                    HP1.HPClass = "MM"

                    'This is on Direct orientation
                    If HP1.Orientation = 0 Then
                        MainHPDirCount += 1
                        HP1.Name = "MD" & MainHPDirCount
                    Else
                        MainHPRevCount += 1
                        HP1.Name = "MR" & MainHPRevCount
                    End If
                End If

                Dim RepHPCount1 = 0
                Dim SubHPCount1 = 0
                For HPIndex2 = HPIndex1 + 1 To UBound(CurrFile.Hairpins)

                    HP2 = CurrFile.Hairpins(HPIndex2)
                    If HP2.ScoreFiltPass = False Then Continue For

                    'FIRST: Check if synonymous (if both have same orientation)
                    If HP2.Orientation = HP1.Orientation Then
                        'Both ApexPos have tp be same
                        If HP2.ApexPosAbs = HP1.ApexPosAbs Then
                            ' Sub hairpins need the same orientation and apex, and the parent must
                            ' not itself be a sub.
                            If HP1.HPClass <> "MS" AndAlso HP1.HPClass <> "RS" Then

                                ' InStr returns a position above 0 when HP2's sub fold string
                                ' appears inside HP1's.
                                If InStr(HP1.SubComp_FoldStr, HP2.SubComp_FoldStr) > 0 Then
                                    SubHPCount1 += 1

                                    If HP1.Orientation = 0 Then
                                        SubHPDirCount += 1
                                    Else
                                        SubHPRevCount += 1
                                    End If

                                    ' The second sub of MD3 becomes MD3_S2. Its class follows the
                                    ' parent: MS under a main, RS under a repeat.
                                    HP2.Name = HP1.Name & "_S" & SubHPCount1
                                    If HP1.HPClass = "MM" Then
                                        HP2.HPClass = "MS"
                                    ElseIf HP1.HPClass = "RM" Then
                                        HP2.HPClass = "RS"
                                    End If
                                    HP2.Parent = HP1
                                    HP1.AddSubHP(HP2)
                                End If
                            End If

                        Else
                            ' Repeats are found only from a main hairpin toward one that is still
                            ' unclassified, so a hairpin already marked as a sub or repeat is
                            ' never claimed again.
                            If HP1.HPClass = "MM" Then
                                If HP2.HPClass = "" Then
                                    If HP2.RepComp_FoldStr = HP1.RepComp_FoldStr Then
                                        'Only then, look out for a matching HP Sequence
                                        If HP2.RepComp_Seq = HP1.RepComp_Seq Then
                                            RepHPCount1 += 1

                                            HP2.HPClass = "RM"
                                            ' The first repeat of MR2 becomes MR2_R1. Later, as
                                            ' HP1, it keeps that name and class RM, so it can get
                                            ' RS subs but no repeats of its own.
                                            HP2.Name = HP1.Name & "_R" & RepHPCount1

                                            If HP1.Orientation = 0 Then
                                                RepHPDirCount += 1
                                            Else
                                                RepHPRevCount += 1
                                            End If

                                            ' The link is recorded on both hairpins.
                                            HP1.AddRepHP(HP2)
                                            HP2.AddRepHP(HP1)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                Next
            Next
        End If

        Dim ProgMajor = System.Reflection.Assembly.GetExecutingAssembly().GetName.Version.Major
        Dim ProgVersion As String = ProgMajor.ToString()

        Dim ProgMinor = System.Reflection.Assembly.GetExecutingAssembly().GetName.Version.Minor
        Dim ProgRevision As String = ProgMinor.ToString()
        ' Major and minor are joined and parsed with Val, so version 2.5 is stored as 2.5.
        CurrFile.ProgVersion = Val(ProgVersion & "." & ProgRevision)

        CurrFile.ScorAlgVersion = ScorAlgVersion
        ' The original input text is passed along with the results so it goes into the written
        ' file.
        CurrFile.Write_RensaTraFile(False, False, System.IO.File.ReadAllText(CurrJob.InpFilePath.Value))

        AppendToLog(Now & vbTab & "Done Searching for Repeated/Sub Hairpins... " & vbCrLf)
        AppendToLog(LeaderTab & "  Found " & RepHPDirCount & " Repeated, " & SubHPDirCount & " Sub Hairpins in Direct Orientation, " & vbCrLf)
        AppendToLog(LeaderTab & "  Found " & RepHPRevCount & " Repeated, " & SubHPRevCount & " Sub Hairpins in Reverse Orientation, " & LineSep)

        AnalysisTimeSpan = Date.Now.Subtract(ThisJob.Progress.StartTime)
        AnalysisTimeString = Math.Round(AnalysisTimeSpan.Hours, 0) & " hours, " & Math.Round(AnalysisTimeSpan.Minutes, 0) & " minutes, " & Math.Round(AnalysisTimeSpan.Seconds, 0) & " seconds"

        AppendToLog(Now & vbTab & "Finished Analysis of File " & CurrJob.Index + 1 & vbCrLf & LeaderTab & "Total Time Required: " & AnalysisTimeString & LineSep & DivLine & LineSep)
        Application.DoEvents()

        LV.Items(ThisJob.Index).SubItems(1).Text = "Done"
        ' Status 1 makes later runs skip this job in both extraction and analysis.
        ThisJob.Status.Value = 1
        Application.DoEvents()
    End Sub

    Public Function RNAFoldFolder()
        RNAFoldFolder = IO.Path.Combine(Application.StartupPath, "RNAFold")
    End Function

    Public Function TempFolder()
        TempFolder = IO.Path.Combine(Application.StartupPath, "TempFiles")
    End Function

    ''' <summary>
    ''' Creates a job tied to this analyzer when none is given, then appends it so its position
    ''' matches the next list-view item.
    ''' </summary>
    Public Function AddJob(Optional ByVal AJ As Job = Nothing)
        If IsNothing(AJ) Then AJ = New Job(Me)
        Jobs.Add(AJ)
        AddJob = AJ
    End Function

    ''' <summary>
    ''' Called off the UI thread, it re-runs through Invoke and returns that result. It clears all
    ''' highlights, then marks one item: selected when no color is given, otherwise the back color
    ''' (which wins over ForeColor) or the fore color. The default item is CurrJob's row.
    ''' </summary>
    Public Function HighlightListViewItem(Optional ByVal ItemIndex As Object = Nothing, Optional ByVal BackColor As Object = Nothing, Optional ByVal ForeColor As Object = Nothing)
        If MainForm.InvokeRequired Then Return MainForm.Invoke(New Func(Of Object, Object, Object, Object)(AddressOf HighlightListViewItem), ItemIndex, BackColor, ForeColor)
        ResetListViewItems()

        If IsNothing(ItemIndex) Then ItemIndex = CurrJob.Index
        With MainForm.ListView1.Items.Item(ItemIndex)
            If IsNothing(BackColor) AndAlso IsNothing(ForeColor) Then
                .Selected = True
            ElseIf Not IsNothing(BackColor) Then
                .BackColor = BackColor
            ElseIf Not IsNothing(ForeColor) Then
                .ForeColor = ForeColor
            End If

            .EnsureVisible()
        End With
        Application.DoEvents()
    End Function

    ''' <summary>
    ''' Returns every list item to unselected black on white.
    ''' </summary>
    Public Function ResetListViewItems()
        For Each LVI As ListViewItem In MainForm.ListView1.Items
            With LVI
                .Selected = False
                .BackColor = Color.White
                .ForeColor = Color.Black
            End With
        Next

    End Function

    ''' <summary>
    ''' Refreshes the file and total progress displays from CurrJob.Progress and Progress, running
    ''' on the UI thread. Hour labels include whole days, so 1 day 3 hours shows 27.
    ''' </summary>
    Public Function SetProgress()
        If MainForm.InvokeRequired Then Return MainForm.Invoke(New Func(Of Object)(AddressOf SetProgress))

        Dim PercCF As Single = 100 * CurrJob.Progress.Prog_PercComplete()
        Dim PercTF As Single = 100 * Progress.Prog_PercComplete()

        ' NaN appears when a total is 0 (for example a job with no windows) and is shown as 0%.
        ' Values over 100, from processing past the estimate, are capped.
        If Single.IsNaN(PercCF) Then PercCF = 0
        If Single.IsNaN(PercTF) Then PercTF = 0
        If PercCF > 100 Then PercCF = 100
        If PercTF > 100 Then PercTF = 100

        MF.Label_CurrTask.Text = CurrJob.Progress.CurrTask
        MF.Label_FileProgress.Text = Math.Round(PercCF, 1) & "% complete"
        MF.ListView1.Items(CurrJob.Index).SubItems(1).Text = Math.Round(PercCF, 0) & "%"
        MF.ProgressBar_Task.Value = Math.Round(PercCF, 0)

        MF.Label_TotalProgress.Text = Math.Round(PercTF, 1) & "% complete"
        MF.ProgressBar_Total.Value = Math.Round(PercTF, 0)


        'Progress Estimate File Progress
        If CurrJob.Progress.NucsProcessed > 0 Then
            Dim PrgBRelForJob = CurrJob.Progress.ElapsedTime()
            Dim TimeBRemForJob = CurrJob.Progress.RemainingTime()

            MF.Label_ETF_h.Text = PrgBRelForJob.Days * 24 + PrgBRelForJob.Hours
            MF.Label_ETF_m.Text = PrgBRelForJob.Minutes
            MF.Label_ETF_s.Text = PrgBRelForJob.Seconds

            MF.Label_RTF_h.Text = TimeBRemForJob.Days * 24 + TimeBRemForJob.Hours
            MF.Label_RTF_m.Text = TimeBRemForJob.Minutes
            MF.Label_RTF_s.Text = TimeBRemForJob.Seconds
        Else
            MF.Label_ETF_h.Text = "0"
            MF.Label_ETF_m.Text = "0"
            MF.Label_ETF_s.Text = "0"

            MF.Label_RTF_h.Text = "?"
            MF.Label_RTF_m.Text = "?"
            MF.Label_RTF_s.Text = "?"
        End If

        ' The run totals are gated on the current job's count, which is never more than the run's
        ' count, so the run's RemainingTime also has a nonzero divisor.
        If CurrJob.Progress.NucsProcessed > 0 Then

            Dim ProgressElapsed_Batch = Progress.ElapsedTime()
            Dim ProgressRemaining_Batch = Progress.RemainingTime()

            Dim PercCompletedTmp As Double = Math.Round(100 * Progress.Prog_PercComplete(), 1)
            If PercCompletedTmp > 100 Then PercCompletedTmp = 100
            MF.Label_TotalProgress.Text = PercCompletedTmp & "% complete"


            MF.Label_ETT_h.Text = ProgressElapsed_Batch.Days * 24 + ProgressElapsed_Batch.Hours
            MF.Label_ETT_m.Text = ProgressElapsed_Batch.Minutes
            MF.Label_ETT_s.Text = ProgressElapsed_Batch.Seconds

            MF.Label_RTT_h.Text = ProgressRemaining_Batch.Days * 24 + ProgressRemaining_Batch.Hours
            MF.Label_RTT_m.Text = ProgressRemaining_Batch.Minutes
            MF.Label_RTT_s.Text = ProgressRemaining_Batch.Seconds

            MF.Label_ETA.Text = Progress.ETA.ToString()
        Else
            MF.Label_ETT_h.Text = "0"
            MF.Label_ETT_m.Text = "0"
            MF.Label_ETT_s.Text = "0"

            MF.Label_RTT_h.Text = "?"
            MF.Label_RTT_m.Text = "?"
            MF.Label_RTT_s.Text = "?"

            MF.Label_ETA.Text = "?"

        End If

        Application.DoEvents()
    End Function

End Class
