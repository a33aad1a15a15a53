Imports VallaLor

''' <summary>Tools › Microarrays: probe design, the analysis of a scanned array, and their averages.</summary>
Public Class MicroarrayTests

    ''' <summary>Clicks a button once the dialog's own loop runs, so that the dialogs it opens get answered too.</summary>
    Private Shared Function ClickLater(D As Form, B As Button) As DialogResult
        D.BeginInvoke(New MethodInvoker(AddressOf B.PerformClick))
        Return DialogResult.None
    End Function

    ''' <summary>
    ''' Designs with two replicates, 5' and 3' linkers and no controls, then Change; returns the probe
    ''' file's lines and the count shown.
    ''' </summary>
    Private Shared Function Design(F As VallaLor.Form1, Target As String, ByRef Shown As String, Optional Change As Action(Of Form_ArrayOligos) = Nothing) As String()
        Dim Count As String = Nothing
        AnswerDialogs(Sub() F.MM_Tools_MicroArrayDesign.PerformClick(),
                      Function(D)
                          Dim Frm = TryCast(D, Form_ArrayOligos)
                          If Frm Is Nothing Then Return TypeFileName(Target)(D)
                          Frm.CheckBox_Mismatch.Checked = False
                          Frm.CheckBox_Flanking.Checked = False
                          Frm.NumericUpDown_mirOligoRepCount.Value = 2
                          Frm.CheckBox_Linker5.Checked = True : Frm.TextBox_Linker5.Text = "AAAAA"
                          Frm.CheckBox_Linker3.Checked = True : Frm.TextBox_Linker3.Text = "CCCCC"
                          If Change IsNot Nothing Then Change(Frm)
                          Count = Frm.Label_OligoCount.Text
                          Return ClickLater(D, Frm.Button_Go)
                      End Function)
        Shown = Count
        Return File.ReadAllLines(Target)
    End Function

    ''' <summary>
    ''' Where a probe's core lies on the forward strand Seq, from 0: probes of a direct hairpin are its
    ''' reverse complement, those of a reverse one read the forward strand.
    ''' </summary>
    Private Shared Function ForwardIndex(Seq As String, Core As String, Orientation As Integer) As Integer
        Return Seq.IndexOf(UCase(If(Orientation = 0, RevCompSeq(Core), Core)))
    End Function

    <Fact>
    Public Sub DesignWritesTheCountedProbesNamedAndTakenFromTheHairpins()
        Using F = StartVallaLor()
            OpenMir(F)
            Dim Shown As String = Nothing
            Dim Lines = Design(F, Path.Combine(NewTempDir(), "probes.txt"), Shown)
            Dim HPs = F.RensaTraFile.FiltHairpins
            Assert.Equal(CStr(HPs.Length * 4), Shown)
            Assert.InRange(Lines.Length, HPs.Length * 4 - 4, HPs.Length * 4)
            Dim Seq = F.RensaTraFile.Sequence.ToUpper
            For Each HP In HPs
                For Each Suffix In {"_5p_R1", "_5p_R2", "_3p_R1", "_3p_R2"}
                    Dim Line = Lines.SingleOrDefault(Function(L) L.StartsWith(HP.Name & Suffix & vbTab))
                    ' A probe that would run past the end of the linear sequence is left out.
                    If Line Is Nothing Then Assert.True(HP.EndPos_Abs > Seq.Length - 30, HP.Name & Suffix) : Continue For
                    Dim Probe = Line.Split(vbTab)(1)
                    Assert.StartsWith("AAAAA", Probe)
                    Assert.EndsWith("CCCCC", Probe)
                    Dim Core = Probe.Substring(5, Probe.Length - 10)
                    Assert.Equal(30, Core.Length)
                    ' Measured from the loop, a probe may reach past the hairpin's start.
                    Dim At As Integer = ForwardIndex(Seq, Core, HP.Orientation) + 1
                    Assert.InRange(At, CInt(HP.StartPos_Abs) - 30, CInt(HP.EndPos_Abs))
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub FivePrimeFlanksLieOnTheFivePrimeProbesSideOfDirectAndReverseHairpins()
        Using F = StartVallaLor()
            OpenMir(F)
            Dim Shown As String = Nothing
            Dim Lines = Design(F, Path.Combine(NewTempDir(), "probes.txt"), Shown,
                               Sub(Frm)
                                   Frm.CheckBox_Flanking.Checked = True
                                   Frm.CheckBox_Flanking3p.Checked = False
                               End Sub)
            Assert.DoesNotContain(Lines, Function(L) L.Contains("_3pFl"))
            Dim Seq = F.RensaTraFile.Sequence.ToUpper
            Dim At = Function(HP As VallaLor.RensaTraFile.Hairpin, Suffix As String) As Integer
                         Dim Probe = Lines.Single(Function(L) L.StartsWith(HP.Name & Suffix & vbTab)).Split(vbTab)(1)
                         Return ForwardIndex(Seq, Probe.Substring(5, Probe.Length - 10), HP.Orientation)
                     End Function
            Dim Flanked = F.RensaTraFile.FiltHairpins.Where(Function(HP) Lines.Any(Function(L) L.StartsWith(HP.Name & "_5pFl"))).ToList
            Assert.Contains(Flanked, Function(HP) HP.Orientation = 1)
            For Each HP In Flanked
                ' Upstream of a direct hairpin's 5p probe, downstream of a reverse one's.
                Assert.True((At(HP, "_5pFl") < At(HP, "_5p_R1")) = (HP.Orientation = 0), HP.Name)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub AnalysisRanksTheHairpinsAndLeavesOutFlaggedAndUnknownSpots()
        Using F = StartVallaLor()
            OpenMir(F)
            Dim Shown As String = Nothing
            Dim Probes = Design(F, Path.Combine(NewTempDir(), "probes.txt"), Shown).Select(Function(L) L.Split(vbTab)(0)).ToList
            Dim HPs = F.RensaTraFile.FiltHairpins
            Dim Best = HPs(HPs.Length - 1).Name, Second = HPs(0).Name
            ' A GenePix-like file with an upper-case extension: the best hairpin's spots are brightest, one spot
            ' is flagged with a value that would top everything, and one spot names no hairpin.
            Dim Rows As New List(Of String) From {"""Name""" & vbTab & """F635 Mean""" & vbTab & """F532 Mean""" & vbTab & """Flags"""}
            For Each P In Probes
                Dim HP = P.Split("_"c)(0)
                Rows.Add(P & vbTab & If(HP = Best, 9000, If(HP = Second, 5000, 1000)) & vbTab & "1000" & vbTab & "0")
            Next
            Rows.Add(Probes(2).Replace("_R1", "_R3") & vbTab & "90000" & vbTab & "1000" & vbTab & "-100")
            Rows.Add("NOHAIRPIN_5p_R1" & vbTab & "80000" & vbTab & "1000" & vbTab & "0")
            Dim Scan = Path.Combine(NewTempDir(), "scan.GPR")
            File.WriteAllLines(Scan, Rows)

            Dim Msgs = AnswerDialogs(Sub() F.MM_Tools_MicroArrayAnalysis.PerformClick(),
                                     Function(D)
                                         If TypeOf D Is Form_ArrayImport Then Return ClickLater(D, DirectCast(D, Form_ArrayImport).Button_Next)
                                         If TypeOf D Is Form_ArrayRead Then
                                             Dim Rd = DirectCast(D, Form_ArrayRead)
                                             Rd.ComboBox_Mode.SelectedIndex = 0
                                             Return ClickLater(D, Rd.Button_Go)
                                         End If
                                         If AllControls(D).OfType(Of ComboBox).Any Then Return TypeFileName(If(D.Text = "Open", Scan, Nothing))(D)
                                         Return DialogResult.No
                                     End Function)
            Assert.Contains(Msgs, Function(M) M.Contains("Open File?"))
            Dim Report = File.ReadAllLines(Path.Combine(Path.GetDirectoryName(Scan), "scan_RensaTra.txt"))
            Assert.Contains("No. of Flagged Spots:" & vbTab & "1", Report)
            Dim Ranked = Report.SkipWhile(Function(L) Not L.StartsWith("Name" & vbTab & "Score")).Skip(1).TakeWhile(Function(L) L <> "").Select(Function(L) L.Split(vbTab)(0)).ToList
            Assert.Equal(HPs.Length, Ranked.Count)
            Assert.Equal({Best, Second}, Ranked.Take(2))
            Assert.DoesNotContain("NOHAIRPIN", Ranked)
        End Using
    End Sub

    <Fact>
    Public Sub ImportAndReadDialogsTakeTheirColumnsFromTheFile()
        Dim Res = Path.Combine(NewTempDir(), "scan.txt")
        File.WriteAllLines(Res, {"Type=plain", "ID" & vbTab & "Ch A" & vbTab & "Ch B"})
        ' A header on the last line read still gives its columns.
        Using Imp As New Form_ArrayImport With {.ResultsFile = Res}
            Imp.Show()
            Imp.NumericUpDown_HeaderLine.Value = 2
            Assert.Equal({"ID", "Ch A", "Ch B"}, Imp.CheckedListBox_Identifiers.Items.Cast(Of String))
        End Using
        ' A file of exactly one page: Read More Lines finds nothing more and keeps the header line.
        File.AppendAllLines(Res, Enumerable.Repeat("x" & vbTab & "1" & vbTab & "2", 498))
        Using Imp As New Form_ArrayImport With {.ResultsFile = Res}
            Imp.Show()
            Imp.NumericUpDown_HeaderLine.Value = 2
            Imp.Button_NextLines.PerformClick()
            Imp.Button_Next.PerformClick()
            Assert.Equal(2, Imp.HeaderLine)
        End Using
        ' Columns that are not GenePix-named are not picked, so Go waits for the user's choices.
        Using Rd As New Form_ArrayRead With {.ResultsFile = Res, .ID_Names = {"ID", "Ch A", "Ch B"}, .ID_Indices = {0, 1, 2}}
            Rd.Show()
            Assert.False(Rd.Button_Go.Enabled)
            Rd.ComboBox_NameID.SelectedIndex = 0
            Rd.ComboBox_Channel1ID.SelectedIndex = 1
            Rd.ComboBox_Channel2ID.SelectedIndex = 0
            Assert.True(Rd.Button_Go.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AverageGivesMeanMedianAndMode()
        Dim Values As Decimal() = {7, 2, 9, 2, 5, 3}
        Assert.Equal(4.666667D, Math.Round(Mathematical.Average(Values, Mathematical.AverageType.Mean), 6))
        Assert.Equal(4D, Mathematical.Average(Values, Mathematical.AverageType.Median))
        Assert.Equal(5D, Mathematical.Average({7D, 5D, 1D}, Mathematical.AverageType.Median))
        Assert.Equal(2D, Mathematical.Average(Values, Mathematical.AverageType.Mode))
        Assert.Equal(3D, Mathematical.Average({9D, 3D, 9D, 3D}, Mathematical.AverageType.Mode))
    End Sub

End Class
