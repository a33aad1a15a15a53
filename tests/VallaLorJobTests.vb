''' <summary>VallaLor's main-window jobs on a .mir written by RensaTra Analyzer's Go, and their rules.</summary>
Public Class VallaLorJobTests

    <Fact>
    Public Sub FileInfoShowsTheFilesNumbers()
        Using F = StartVallaLor()
            OpenMir(F)
            ' File Info shows a message box; AnswerDialogs returns its text, which must give the
            ' 15 hairpins of b.mir and mention b.gb.
            Dim Msgs = AnswerDialogs(Sub() F.MM_File_Info.PerformClick())
            Assert.Contains(Msgs, Function(M) M.Contains("Total # of Hairpins    :" & vbTab & "15") AndAlso M.Contains("b.gb"))
        End Using
    End Sub

    <Fact>
    Public Sub ExportWritesTheFilteredHairpins()
        Using F = StartVallaLor()
            OpenMir(F)
            Dim Target = Path.Combine(NewTempDir(), "export.txt")
            AnswerDialogs(Sub() F.MM_File_Export.PerformClick(), TypeFileName(Target))
            ' Data rows follow the header line that starts with "Rank"; the second column holds
            ' names, compared as sorted lists so the ranking order does not matter.
            Dim Rows = File.ReadAllLines(Target).SkipWhile(Function(L) Not L.StartsWith("Rank" & vbTab)).Skip(1).ToList
            Assert.Equal(F.RensaTraFile.FiltHairpins.Select(Function(H) H.Name).OrderBy(Function(N) N), Rows.Select(Function(L) L.Split(vbTab)(1)).OrderBy(Function(N) N))
        End Using
    End Sub

    <Fact>
    Public Sub CloseClearsTheWindowAndExitQuits()
        ' No Using here, because Quit must dispose the form itself, which is checked at the end.
        Dim F = StartVallaLor()
        OpenMir(F)
        ' Close must drop the loaded file, empty the hairpin list and clear the chart image.
        F.MM_File_Close.PerformClick()
        Assert.Null(F.RensaTraFile)
        Assert.Empty(F.ComboBox_Hairpins.Items)
        Assert.Null(F.RensaTraChartViewer.Image)
        F.MM_File_Quit.PerformClick()
        Assert.True(F.IsDisposed)
    End Sub

    ''' <summary>Answers Form_Filter2: sets the minimum score and the repeat box, then Apply.</summary>
    Private Shared Function SetFilter(MinScore As String, Reps As Boolean) As Func(Of Form, DialogResult)
        ' Non-filter windows get OK so that any message box closes; returning None leaves the
        ' result to the Apply click.
        Return Function(D)
                   Dim Flt = TryCast(D, VallaLor.Form_Filter2)
                   If Flt Is Nothing Then Return DialogResult.OK
                   ' The score box is a combo whose text is typed, so both numbers and "Any" can
                   ' be set.
                   Flt.ComboBox_Filt_Score.Text = MinScore
                   Flt.CB_FiltRep.Checked = Reps
                   Flt.Button_Apply.PerformClick()
                   Return DialogResult.None
               End Function
    End Function

    <Fact>
    Public Sub FilterAppliesToListCountAndChartAndIsKeptForTheNextOpen()
        Using F = StartVallaLor()
            OpenMir(F)
            Dim Before = F.RensaTraFile.FiltHairpinCount
            ' A minimum score of 100 must drop some hairpins but not all, and the list, the "n of
            ' 15" label and the chart must all show the same kept count.
            AnswerDialogs(Sub() F.MM_Edit_Filter.PerformClick(), SetFilter("100", False))
            Dim Kept = F.RensaTraFile.FiltHairpins
            Assert.InRange(Kept.Length, 1, Before - 1)
            Assert.All(Kept, Sub(H) Assert.True(H.RefScore >= 100))
            Assert.Equal(Kept.Length, F.ComboBox_Hairpins.Items.Count)
            Assert.StartsWith(Kept.Length & " of 15", F.Label_HPCnt.Text)
            Assert.Equal(Kept.Length, F.RensaTraChart.ChartHairpins.Length)

            ' Opening the file again must restore the filter, with minimum score 100 and the same
            ' number of hairpins passing.
            OpenMir(F)
            Assert.Equal(100, F.RensaTraFile.Filters.MinRScore)
            Assert.Equal(Kept.Length, F.RensaTraFile.FiltHairpinCount)
        End Using
    End Sub

    <Fact>
    Public Sub TheChartsEditFilterKeepsTheListInSortOrder()
        Using F = StartVallaLor()
            OpenMir(F)
            ' Index 0 is the default sort; the list is checked below to be in descending score
            ' order.
            Assert.Equal(0, F.ComboBox_Sort.SelectedIndex)
            ' The filter opened from the chart's menu, with score "Any" and repeats shown, must
            ' rebuild the list without losing that order.
            AnswerDialogs(Sub() F.RensaTraChart.VMG_MI_EditFilter.PerformClick(), SetFilter("Any", True))
            ' Each listed name is mapped back to its hairpin's score so the list order can be
            ' checked.
            Dim Scores = F.ComboBox_Hairpins.Items.Cast(Of String).Select(Function(N) F.RensaTraFile.FiltHairpins.First(Function(H) H.Name = N).RefScore).ToList
            Assert.True(Scores.Count > 1)
            Assert.Equal(Scores.OrderByDescending(Function(N) N), Scores)
        End Using
    End Sub

    <Fact>
    Public Sub UnclassifiedHairpinsAreNotListed()
        Dim Mir = DataFile("b.mir")
        ' Each row holding the tab-separated fields MR5, R, MM loses the first and third of them,
        ' leaving those hairpins with an empty class.
        File.WriteAllText(Mir, File.ReadAllText(Mir).Replace(vbTab & "MR5" & vbTab & "R" & vbTab & "MM" & vbTab, vbTab & vbTab & "R" & vbTab & vbTab))
        Using F = StartVallaLor()
            OpenMir(F, Mir)
            ' All 15 hairpins are still read, but none with an empty class may appear in the list
            ' or pass the filter.
            Assert.Equal(15, F.RensaTraFile.HairpinCount)
            Assert.DoesNotContain("", F.ComboBox_Hairpins.Items.Cast(Of String))
            Assert.DoesNotContain(F.RensaTraFile.FiltHairpins, Function(H) H.HPClass = "")
        End Using
    End Sub

    <Fact>
    Public Sub OpenSaysSoForAFileThatIsNoMir()
        Dim NotMir = Path.Combine(NewTempDir(), "x.mir")
        ' The file has a .mir name but holds only a sequence header line.
        File.WriteAllText(NotMir, "LOCUS       X  10 bp" & vbCrLf)
        Using F = StartVallaLor()
            ' OpenMir drops the texts of windows titled "Open:", so Msgs holds only the messages
            ' that follow; nothing may stay loaded.
            Dim Msgs = OpenMir(F, NotMir)
            Assert.Contains(Msgs, Function(M) M.Contains("not a Valid RensaTra File"))
            Assert.Null(F.RensaTraFile)
        End Using
    End Sub

    <Fact>
    Public Sub FindHairpinSelectsByNameAndSaysWhenUnknown()
        Using F = StartVallaLor()
            OpenMir(F)
            Dim HP = F.RensaTraFile.FiltHairpins(1)
            ' The name is typed in lower case, so the search must ignore case and select the
            ' hairpin in both the file and the chart.
            AnswerDialogs(Sub() F.Button_FindHairpin.PerformClick(), TypeInto(LCase(HP.Name)))
            Assert.Same(HP, F.RensaTraFile.SelectedHairpin)
            Assert.Same(HP, F.RensaTraChart.SelHP)
            ' A name that matches no hairpin must bring a message instead.
            Dim Msgs = AnswerDialogs(Sub() F.Button_FindHairpin.PerformClick(), TypeInto("XX9"))
            Assert.Contains(Msgs, Function(M) M.Contains("Hairpin Not Found!"))
        End Using
    End Sub

    <Fact>
    Public Sub FindSequenceGivesReverseHitsInForwardPositionsAndOKSelectsTheHit()
        Using F = StartVallaLor()
            OpenMir(F)
            ' Substring(20, 15) takes forward bases 21 to 35 counted from 1; their reverse
            ' complement in lower case can match only on the reverse strand.
            Dim Query = RevCompSeq(F.RensaTraFile.Sequence.Substring(20, 15)).ToLower
            Dim Preview As Integer
            AnswerDialogs(Sub() F.Button_FindSequence.PerformClick(),
                                     Function(D)
                                         Dim Fs = TryCast(D, VallaLor.Form_FindSequence)
                                         If Fs Is Nothing Then Return DialogResult.OK
                                         Fs.TextBox_Sequence.Text = Query
                                         Fs.Button_Find.PerformClick()
                                         ' Find previews the hit on the chart while the dialog is
                                         ' still open, so the position is captured before OK.
                                         Preview = F.RensaTraChart.SelStartPos
                                         Fs.Button_OK.PerformClick()
                                         Return DialogResult.None
                                     End Function)
            ' The reverse hit must be given in forward coordinates, 21 to 35, with orientation 1.
            Assert.Equal(21, Preview)
            Assert.Equal(21, F.RensaTraChart.SelStartPos)
            Assert.Equal(35, F.RensaTraChart.SelEndPos)
            Assert.Equal(1, F.RensaTraChart.SelOrient)
            ' A fresh dialog with an empty sequence box must warn when Find is clicked.
            Using Empty As New VallaLor.Form_FindSequence(F.RensaTraFile)
                Empty.Show()
                Assert.Contains(AnswerDialogs(Sub() Empty.Button_Find.PerformClick()), Function(M) M.Contains("Please enter a sequence"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TheListSortsByItsChoicesAndPickingAnEntrySelectsTheHairpinEverywhere()
        Using F = StartVallaLor()
            OpenMir(F)
            ' Index 1 sorts by hairpin number, ascending; index 0 sorts by score, descending, and
            ' the list must follow the same order as FiltHairpins.
            F.ComboBox_Sort.SelectedIndex = 1
            Assert.Equal(F.RensaTraFile.FiltHairpins.Select(Function(H) H.Number).OrderBy(Function(N) N), F.RensaTraFile.FiltHairpins.Select(Function(H) H.Number))
            F.ComboBox_Sort.SelectedIndex = 0
            Assert.Equal(F.RensaTraFile.FiltHairpins.Select(Function(H) H.RefScore).OrderByDescending(Function(N) N), F.RensaTraFile.FiltHairpins.Select(Function(H) H.RefScore))
            Assert.Equal(F.RensaTraFile.FiltHairpins(0).Name, F.ComboBox_Hairpins.Items(0))

            ' Picking the third entry must select the third filtered hairpin in the file, the
            ' chart and the name label.
            F.ComboBox_Hairpins.SelectedIndex = 2
            Dim HP = F.RensaTraFile.FiltHairpins(2)
            Assert.Same(HP, F.RensaTraFile.SelectedHairpin)
            Assert.Same(HP, F.RensaTraChart.SelHP)
            Assert.Equal(HP.Name, F.Label_HPName.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ClickingAChartPointSelectsItsHairpin()
        Using F = StartVallaLor()
            OpenMir(F)
            Dim C = F.RensaTraChart
            ' The chosen hairpin's pair of apex position and score is unique on the chart, so a
            ' click at that point can match only it.
            Dim HP = C.ChartHairpins.First(Function(H) C.ChartHairpins.Count(Function(O) O.ApexPosAbs = H.ApexPosAbs AndAlso O.RefScore = H.RefScore) = 1)
            ' OnMouseDown is protected, so it is invoked by reflection, at the pixel that GetXPos
            ' and GetYPos give for the hairpin.
            Dim Down = GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Down.Invoke(F.RensaTraChartViewer, {New MouseEventArgs(MouseButtons.Left, 1, C.GetXPos(HP.ApexPosAbs), C.GetYPos(HP.RefScore), 0)})
            Assert.Same(HP, F.RensaTraFile.SelectedHairpin)
            Assert.Equal(HP.Name, F.Label_HPName.Text)
        End Using
    End Sub

    <Fact>
    Public Sub GetHPMatchesTheWholeCoordsOfSeveralPoints()
        ' Each image-map line stands for the hairpin at the same index. "25,10,15,20" contains
        ' "5,10,15,20", and "5,10,15,2" is its prefix, so each of A, B and D is found only if the
        ' whole coords string must match.
        Dim C As New VallaLor.RENSATRA_Chart
        Dim A As New VallaLor.RensaTraFile.Hairpin, B As New VallaLor.RensaTraFile.Hairpin, D As New VallaLor.RensaTraFile.Hairpin
        C.ChartHairpins = {A, B, D}
        C.My_ImageMap = "<area coords=""5,10,15,20"" title='a'>" & vbCrLf & "<area coords=""25,10,15,20"" title='b'>" & vbCrLf & "<area coords=""5,10,15,2"" title='d'>"
        For Each Pair In {Tuple.Create("5,10,15,20", A), Tuple.Create("25,10,15,20", B), Tuple.Create("5,10,15,2", D)}
            Dim E As New ChartDirector.WinHotSpotEventArgs(New Hashtable From {{"coords", Pair.Item1}}, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Assert.Same(Pair.Item2, C.GetHP(E))
        Next
    End Sub

    <Fact>
    Public Sub ChartPixelsAndValuesMapBothWaysAndZoomKeepsWithinTheAxis()
        Using F = StartVallaLor()
            OpenMir(F)
            Dim C = F.RensaTraChart
            ' The x minimum must map to the plot's left edge; on y the minimum maps to the bottom
            ' edge and the maximum to the top, because pixel y grows downward.
            Assert.Equal(CInt(C.PlotX), CInt(C.GetXPos(C.X.MinVal)))
            Assert.Equal(CInt(C.PlotY + C.PlotHeight), CInt(C.GetYPos(C.Y.MinVal)))
            Assert.Equal(CInt(C.PlotY), CInt(C.GetYPos(C.Y.MaxVal)))
            ' Value to pixel and back must return within one unit, since pixels round the value.
            For Each V In {50, 200, 300}
                Assert.InRange(CDbl(C.GetXVal(C.GetXPos(V))), V - 1.0, V + 1.0)
            Next
            Assert.InRange(CDbl(C.GetYVal(C.GetYPos(100.0))), 99.0, 101.0)
            ' Zooming in by half near the start keeps the width and moves the view to the axis start.
            Dim Width = C.X.MaxVal - C.X.MinVal
            ' Zooming by 0.5 around 10 halves the width; a view that would begin before 1 is moved
            ' to begin at 1, so a width of 435 gives a maximum of 218.
            C.ZoomX(0.5, 10)
            Assert.Equal(1, C.X.MinVal)
            Assert.Equal(1 + Int(Width / 2), C.X.MaxVal)
            ' ResetXY must restore the full axis, whose maximum for this file is 436.
            C.ResetXY()
            Assert.Equal(436, C.X.MaxVal)
        End Using
    End Sub

    <Fact>
    Public Sub CopyInfoToFileWritesTheSelectedHairpinsInfo()
        Using F = StartVallaLor()
            OpenMir(F)
            ' The file must hold exactly what GetInfoText(True) returns for the first listed
            ' hairpin.
            F.ComboBox_Hairpins.SelectedIndex = 0
            Dim Target = Path.Combine(NewTempDir(), "hp.txt")
            AnswerDialogs(Sub() F.Button_SaveInfo.PerformClick(), TypeFileName(Target))
            Assert.Equal(F.RensaTraFile.SelectedHairpin.GetInfoText(True), File.ReadAllText(Target))
        End Using
    End Sub

    <Fact>
    Public Sub OptionsToggleTheChartAndTheStructures()
        Using F = StartVallaLor()
            OpenMir(F)
            ' Each option toggles: the chart panel by its visibility, the structure panel by a
            ' width of zero, and AutoDraw by flipping its value.
            F.MM_Options_PanelChart.PerformClick()
            Assert.False(F.Panel_Graph.Visible)
            F.MM_Options_PanelChart.PerformClick()
            Assert.True(F.Panel_Graph.Visible)
            F.MM_Options_PanelHP.PerformClick()
            Assert.Equal(0, F.Panel_Struct.Width)
            F.MM_Options_PanelHP.PerformClick()
            Assert.True(F.Panel_Struct.Width > 0)
            Dim Auto = F.HPViewer.AutoDraw
            F.MM_Options_AutoDraw.PerformClick()
            Assert.NotEqual(Auto, F.HPViewer.AutoDraw)
        End Using
    End Sub

    <Fact>
    Public Sub HelpShowsTheHelpFileAndAboutShowsVallaLor()
        Using F = StartVallaLor()
            F.MM_Help_HelpFile.PerformClick()
            ' The help window is shown modeless, so it is found among the open forms as the newest
            ' Form_Info.
            Dim Help = Application.OpenForms.OfType(Of Form_Info).Last
            Assert.Equal(File.ReadAllText(Path.Combine(ExeDir, "ProgFiles", "Help.txt")), Help.TextBox_Info.Text)
            ' OK closes the modeless help window; Form_Info shown as a dialog still returns OK.
            Help.Button_OK.PerformClick()
            Assert.True(Help.IsDisposed)
            Dim Res As DialogResult
            ' TypeInto clicks OK on the dialog, which must then return OK.
            AnswerDialogs(Sub() Res = New Form_Info().ShowDialog(), TypeInto(""))
            Assert.Equal(DialogResult.OK, Res)
            Dim Msgs = AnswerDialogs(Sub() F.MM_Help_About.PerformClick())
            ' The About message must start with its title and contain the trimmed text of
            ' About.txt.
            Assert.Contains(Msgs, Function(M) M.StartsWith("About VallaLor") AndAlso M.Contains(File.ReadAllText(Path.Combine(ExeDir, "ProgFiles", "About.txt")).Trim))
        End Using
    End Sub

    <Fact>
    Public Sub TheFilterPassesByClassSizeScoreAndOrientation()
        Using F = StartVallaLor()
            OpenMir(F)
            Dim Flt = F.RensaTraFile.Filters
            ' With repeats off, classes RM and RS are dropped; orientation must be 1, size from 52
            ' to 60 inclusive and score at least 5. The expected result is worked out for each
            ' hairpin and compared with FilterHP.
            Flt.RepHPs = False : Flt.SubHPs = True : Flt.MainHPs = True
            Flt.Orientation = 1 : Flt.MinSize = 52 : Flt.MaxSize = 60 : Flt.MinRScore = 5
            For Each H As VallaLor.RensaTraFile.Hairpin In F.RensaTraFile.Hairpins
                Dim Expected = H.HPClass <> "RM" AndAlso H.HPClass <> "RS" AndAlso H.Orientation = 1 AndAlso H.Size >= 52 AndAlso H.Size <= 60 AndAlso H.RefScore >= 5
                Assert.True(Expected = Flt.FilterHP(H), H.Name)
            Next
            ' With orientation 2 and zero for sizes and score, only the class settings decide:
            ' with sub hairpins off and repeats on, only MM and RM pass.
            Flt.SubHPs = False : Flt.RepHPs = True : Flt.Orientation = 2 : Flt.MinSize = 0 : Flt.MaxSize = 0 : Flt.MinRScore = 0
            For Each H As VallaLor.RensaTraFile.Hairpin In F.RensaTraFile.Hairpins
                Assert.True((H.HPClass = "MM" OrElse H.HPClass = "RM") = Flt.FilterHP(H), H.Name)
            Next
        End Using
    End Sub

End Class
