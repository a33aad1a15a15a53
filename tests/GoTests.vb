''' <summary>RensaTra Analyzer's Go and the rules it rests on.</summary>
Public Class GoTests

    <Fact>
    Public Sub GoWritesAMirPerJobAndAMissingInputEndsInError()
        Using F = StartAnalyzer()
            Dim Fasta = DataFile("a.fasta"), GenBank = DataFile("b.gb")
            ' This file is never created, so its job must end in Error and no .mir may appear for
            ' it.
            Dim Missing = Path.Combine(NewTempDir(), "gone.fasta")
            ' A sequence of 50 nucleotides or fewer has no window to fold, and its job still ends.
            Dim ShortSeq = Path.Combine(NewTempDir(), "short.fasta")
            ' The 40 nucleotides fall under the 50 that a window needs.
            File.WriteAllText(ShortSeq, ">short" & vbLf & New String("A"c, 40) & vbLf)
            QueueJobs(F, {Fasta, GenBank, Missing, ShortSeq})
            RunGo(F)

            ' The rows follow the order of the queue, and the second column holds each job's
            ' status text.
            Assert.Equal({"Done", "Done", "Error", "Done"}, F.ListView1.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(1).Text))
            Assert.False(File.Exists(Path.ChangeExtension(Missing, ".mir")))
            For Each Inp In {Fasta, GenBank}
                Dim Text = File.ReadAllText(Path.ChangeExtension(Inp, ".mir"))
                Assert.StartsWith(">Program Version:", Text)
                Assert.Contains(">Sequence:", Text)
                Dim Mir = ReadMir(Path.ChangeExtension(Inp, ".mir"))
                Assert.True(Mir.HairpinCount > 0)
                For Each HP As RensaTraFile.Hairpin In Mir.Hairpins
                    ' A fold string has one character per nucleotide. With the default settings no
                    ' hairpin under 50 is kept.
                    Assert.Equal(HP.Size, HP.FoldString.Length)
                    Assert.True(HP.Size >= 50)
                Next
            Next
            ' The FASTA file's second record is not read into the first.
            Assert.Contains("Extracted 824 Nucleotides", F.TextBox_Prog.Text)
            ' A separate count for each input shows how many nucleotides were extracted from each
            ' file.
            Assert.Contains("Extracted 436 Nucleotides", F.TextBox_Prog.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AMissingFoldingProgramAsksAndAbortEndsTheJobInError()
        Dim Exe = Path.Combine(ExeDir, "ProgFiles", "RNAFold", "RNAfold.exe")
        ' With RNAfold.exe renamed, the fold call fails. Finally renames it back so that later
        ' tests find it even after a failed assert.
        File.Move(Exe, Exe & ".off")
        Try
            Using F = StartAnalyzer()
                QueueJobs(F, {DataFile("b.gb")})
                ' The handler answers every dialog with Abort, which must end the job in Error.
                Dim Msgs = RunGo(F, Function(D) DialogResult.Abort)
                Assert.Contains(Msgs, Function(M) M.Contains("A problem occured while executing RNAFold"))
                Assert.Equal("Error", F.ListView1.Items(0).SubItems(1).Text)
            End Using
        Finally
            File.Move(Exe & ".off", Exe)
        End Try
    End Sub

    <Fact>
    Public Sub WindowsAreCutLinearOrAroundTheOriginWhenCircular()
        Dim R As New RensaTraFile
        ' The sequence is 300 A, then CCGG, then 46 U, which makes 350 nucleotides. It is cut into
        ' windows of 200 at a step of 100.
        R.Properties.Sequence = New String("A"c, 300) & "CCGG" & New String("U"c, 46)
        R.Properties.WindowSize = 200
        R.Properties.StepSize = 100
        R.SetWindows()
        ' Linear: no window starts within the last 50 nucleotides, and the last one is cut short.
        Assert.Equal(3, R.WindowsCount)
        Assert.Equal(150, R.Windows(2).GetSequence.Length)

        R.Properties.Configuration = 1
        R.SetWindows()
        ' Circular, a fourth window starts at 300. It takes the last 50 nucleotides (CCGG and 46
        ' U) and then 150 A from the origin.
        Assert.Equal(4, R.WindowsCount)
        Dim Wrapped = R.Windows(3).GetSequence
        Assert.Equal(200, Wrapped.Length)
        Assert.Equal(New String("U"c, 46) & New String("A"c, 104), Wrapped.Substring(4, 150))
        ' The reverse strand is the reverse complement of the whole window.
        Assert.Equal(RevCompSeq(Wrapped), R.Windows(3).GetSequence(1))
        ' The wrapped window ends in A, so its reverse complement begins with T, given as T rather
        ' than U.
        Assert.StartsWith("TTTT", R.Windows(3).GetSequence(1))
    End Sub

    <Fact>
    Public Sub TheJobsHairpinFiltersBoundSizeAndScore()
        Using F = StartAnalyzer()
            Dim Inputs = {DataFile("a.fasta"), DataFile("a.fasta"), DataFile("a.fasta")}
            QueueJobs(F, Inputs, Sub(J)
                                     ' Jobs are told apart by their input path, so each filter
                                     ' reaches its own job only when every call to DataFile gives
                                     ' its own path.
                                     If J.InpFilePath.Value = Inputs(0) Then J.MinHPSize.Value = 60
                                     If J.InpFilePath.Value = Inputs(1) Then J.MinHPSize.Value = 30 : J.MaxHPSize.Value = 55
                                     If J.InpFilePath.Value = Inputs(2) Then J.MinRScore.Value = 20
                                 End Sub)
            RunGo(F)
            Dim Big = ReadMir(Path.ChangeExtension(Inputs(0), ".mir")).Hairpins
            Dim Small = ReadMir(Path.ChangeExtension(Inputs(1), ".mir")).Hairpins
            Dim Scored = ReadMir(Path.ChangeExtension(Inputs(2), ".mir")).Hairpins
            ' NotEmpty keeps the loops below from passing with nothing to check.
            Assert.NotEmpty(Big) : Assert.NotEmpty(Small) : Assert.NotEmpty(Scored)
            For Each H As RensaTraFile.Hairpin In Big : Assert.True(H.Size >= 60) : Next
            For Each H As RensaTraFile.Hairpin In Small : Assert.InRange(H.Size, 30, 55) : Next
            For Each H As RensaTraFile.Hairpin In Scored : Assert.True(H.RefScore >= 20) : Next
        End Using
    End Sub

    <Fact>
    Public Sub HairpinsAreClassedMainSubAndRepeated()
        Using F = StartAnalyzer()
            Dim Inp = DataFile("rep.fasta")
            QueueJobs(F, {Inp}, Sub(J) J.Orient.Value = 0)
            RunGo(F)
            ' Hairpins with an empty class are left out before any of the class checks.
            Dim HPs = ReadMir(Path.ChangeExtension(Inp, ".mir")).Hairpins.Cast(Of RensaTraFile.Hairpin).Where(Function(H) H.HPClass <> "").ToList
            Dim Main = HPs.Where(Function(H) H.HPClass = "MM").ToList
            Dim Rep = HPs.Single(Function(H) H.HPClass = "RM")
            ' The second copy of the hairpin repeats the first.
            Assert.Contains(Main, Function(M) Rep.Name = M.Name & "_R1" AndAlso M.FoldString = Rep.FoldString AndAlso M.StartPos < Rep.StartPos)
            For Each S In HPs.Where(Function(H) H.HPClass = "MS" OrElse H.HPClass = "RS")
                ' The parent is found by the name prefix Name & "_S", and Single fails unless
                ' exactly one hairpin matches.
                Dim Parent = HPs.Single(Function(H) S.Name.StartsWith(H.Name & "_S"))
                Assert.Equal(If(S.HPClass = "MS", "MM", "RM"), Parent.HPClass)
                Assert.Equal(Parent.ApexPosAbs, S.ApexPosAbs)
            Next
            Assert.Contains(HPs, Function(H) H.HPClass = "RS")
            For Each H As RensaTraFile.Hairpin In HPs : Assert.Equal(0, H.Orientation) : Next
        End Using
    End Sub

    <Fact>
    Public Sub ReadOutputFileTakesGoodOutputAndRefusesBrokenOutput()
        Dim Dir = NewTempDir()
        Dim RF As New RNAFold(Dir)
        ' Read_OutputFile is a private instance method, so it is reached through reflection with
        ' NonPublic and Instance.
        Dim Read = GetType(RNAFold).GetMethod("Read_OutputFile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        RF.Entries.Add("GGGGAAAACCCC")
        RF.Entries.Add("AAAAAAAAAAAA")
        ' The records RF_0 and RF_1 follow the order of Entries, and each energy stands in
        ' parentheses after its structure.
        File.WriteAllText(Path.Combine(Dir, "RF_Out.txt"), ">RF_0" & vbCrLf & "GGGGAAAACCCC" & vbCrLf & "((((....)))) (-4.20)" & vbCrLf &
                          ">RF_1" & vbCrLf & "AAAAAAAAAAAA" & vbCrLf & "............ ( 0.00)" & vbCrLf)
        Assert.True(Read.Invoke(RF, New Object() {RF.Entries, RNAFold.Executable.RNAFold, False}))
        Assert.Equal("((((....))))", RF.Entries(0).FoldResults(0).FoldString)
        ' The energy is compared as a Single, hence the -4.2! literal.
        Assert.Equal(-4.2!, RF.Entries(0).FoldResults(0).Energy)
        Assert.True(RF.Entries(1).AnalysisOK)

        ' A header that names no entry, and a result line shorter than its sequence.
        For Each Broken In {">RF_5" & vbCrLf & "GGGG" & vbCrLf & "(..) (-1.00)", ">RF_0" & vbCrLf & "GGGGAAAACCCC" & vbCrLf & "((..))"}
            File.WriteAllText(Path.Combine(Dir, "RF_Out.txt"), Broken & vbCrLf)
            Assert.False(Read.Invoke(RF, New Object() {RF.Entries, RNAFold.Executable.RNAFold, False}))
        Next
    End Sub

End Class
