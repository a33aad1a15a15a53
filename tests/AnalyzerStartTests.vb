''' <summary>Part 001's start, its settings and its job list files.</summary>
Public Class AnalyzerStartTests

    <Fact>
    Public Sub StartCreatesForm1AndReadsTheSettings()
        ' Set_ScoreLenMax is zeroed first, so the asserts can only pass if the start reads it
        ' again from the settings file at SettProc_CurrPath. A value left in this shared global by
        ' an earlier test would not count.
        Set_ScoreLenMax = 0
        Using F = StartAnalyzer()
            ' StartAnalyzer must return the very form that the program keeps as MainForm, not a
            ' second instance.
            Assert.Same(F, MainForm)
            Assert.Equal(Read_SetArr(SettProc_CurrPath)(0), CDbl(Set_ScoreLenMax))
            Assert.True(Set_ScoreLenMax >= 30)
        End Using
    End Sub

    <Fact>
    Public Sub SaveListThenOpenListRoundTripsTheQueue()
        Using F = StartAnalyzer()
            ' The action gives every queued job a window size of 300. Only the first job's value
            ' is checked after the file is read back.
            QueueJobs(F, {"/data/a.fasta", "/data/b.gb"}, Sub(J) J.WinSize.Value = 300)
            Dim ListFile = Path.Combine(NewTempDir(), "list.txt")
            F.WriteListFile(ListFile)
            ' With the queue emptied, the two jobs counted below can only have come from the list
            ' file.
            VMA.Jobs.Clear()
            F.ReadListFile(ListFile)

            Assert.Equal(2, VMA.Jobs.Count)
            Assert.Equal("/data/b.gb", VMA.Jobs(1).InpFilePath.Value)
            Assert.Equal(300, VMA.Jobs(0).WinSize.Value)
            ' The rows are rebuilt from the file too, and a cell of the second row shows only the
            ' file name "b.gb", not its full path.
            Assert.Equal(2, F.ListView1.Items.Count)
            Assert.Contains(F.ListView1.Items(1).SubItems.Cast(Of ListViewItem.ListViewSubItem), Function(S) S.Text = "b.gb")
        End Using
    End Sub

    <Fact>
    Public Sub OpenListRefusesAFileWithoutItsHeader()
        Using F = StartAnalyzer()
            QueueJobs(F, {"/data/a.fasta"})
            Dim ListFile = Path.Combine(NewTempDir(), "list.txt")
            ' The file has a job line but no header line. ReadListFile must show a warning and
            ' leave the one queued job alone.
            File.WriteAllText(ListFile, "a.fasta" & vbTab & "a.mir" & vbCrLf)
            Dim Msgs = AnswerDialogs(Sub() F.ReadListFile(ListFile))

            Assert.Contains(Msgs, Function(M) M.Contains("not a Valid RensaTra List File"))
            Assert.Equal(1, VMA.Jobs.Count)
        End Using
    End Sub

    <Fact>
    Public Sub MoveToTopAndBottomMoveTheJobsAndNumberTheRowsAnew()
        Using F = StartAnalyzer()
            QueueJobs(F, {"/data/1.fasta", "/data/2.fasta", "/data/3.fasta", "/data/4.fasta"})
            ' Order lists the jobs by file name without extension, and Numbers lists the
            ' first-column text of the rows. After every move the row numbers must still run 1 to
            ' n.
            Dim Order = Function() String.Join(" ", VMA.Jobs.Cast(Of Job).Select(Function(J) Path.GetFileNameWithoutExtension(J.InpFilePath.Value)))
            Dim Numbers = Function() String.Join(" ", F.ListView1.Items.Cast(Of ListViewItem).Select(Function(I) I.Text))
            F.ListView1.Items(2).Selected = True
            ' Row index 2 holds job "3", so moving it to the top turns 1 2 3 4 into 3 1 2 4.
            F.CMI_MoveTop.PerformClick()
            Assert.Equal("3 1 2 4", Order())
            Assert.Equal("1 2 3 4", Numbers())
            F.ListView1.SelectedItems.Clear()
            F.ListView1.Items(1).Selected = True
            ' Row index 1 now holds job "1", so moving it to the bottom turns 3 1 2 4 into 3 2 4
            ' 1.
            F.CMI_MoveBottom.PerformClick()
            Assert.Equal("3 2 4 1", Order())
            Assert.Equal("1 2 3 4", Numbers())
            ' Move Up with no row selected moves nothing.
            F.ListView1.SelectedItems.Clear()
            F.CMI_MoveUp.PerformClick()
            Assert.Equal("3 2 4 1", Order())
        End Using
    End Sub

    <Fact>
    Public Sub JobOptionsCancelLeavesTheJobAndOkStoresTheTypedCriteria()
        Using F = StartAnalyzer()
            ' A status of 2 is set so that the Cancel check further down can see it kept.
            QueueJobs(F, {"/data/a.fasta"}, Sub(J) J.Status.Value = 2)
            Dim J0 As Job = VMA.Jobs(0)
            Dim Other = Path.Combine(NewTempDir(), "other.mir")
            F.ListView1.Items(0).Selected = True
            ' In the options dialog a new output file is picked, then Cancel is pressed.
            AnswerDialogs(Sub() F.FMI_EditFile.PerformClick(),
                          Function(D)
                              Dim O = TryCast(D, Form_JopOptions)
                              ' Any dialog other than the options form is the file picker opened
                              ' by CB_OutpFile, and it is answered with the path of Other.
                              If O Is Nothing Then Return TypeFileName(Other)(D)
                              ' BeginInvoke queues the clicks to run once the modal options form
                              ' is pumping messages. Returning None leaves that form to close
                              ' itself.
                              O.BeginInvoke(Sub()
                                                O.CB_OutpFile.PerformClick()
                                                O.CB_Cancel.PerformClick()
                                            End Sub)
                              Return DialogResult.None
                          End Function)
            ' After Cancel, the output path is still the input path with .mir, not Other.
            Assert.Equal("/data/a.mir", J0.OutFilePath.Value)
            Assert.Equal(2, J0.Status.Value)
            ' Typed a key at a time, a score keeps its leading zero and a size its decimal point.
            AnswerDialogs(Sub() F.FMI_EditFile.PerformClick(),
                          Function(D)
                              Dim O = DirectCast(D, Form_JopOptions)
                              O.ComboBox_RScore.Text = "" : O.ComboBox_SizeMax.Text = ""
                              ' Each appended character passes the partial text ("0", "0.", "0.5")
                              ' through the combo box's own text handling.
                              For Each C In "0.5" : O.ComboBox_RScore.Text &= C : Next
                              For Each C In "60.5" : O.ComboBox_SizeMax.Text &= C : Next
                              O.BeginInvoke(New MethodInvoker(AddressOf O.CB_Ok.PerformClick))
                              Return DialogResult.None
                          End Function)
            Assert.Equal(0.5, CDbl(J0.MinRScore.Value))
            Assert.Equal(60.5, CDbl(J0.MaxHPSize.Value))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsApplyWritesTheFileThatTheNextStartReads()
        ' The settings file is saved here and restored in Finally, so the values 150 and 60 never
        ' reach later starts, even when an assert fails.
        Dim Saved = File.ReadAllText(SettProc_CurrPath)
        Try
            Using S As New Form_Settings
                S.Show()
                S.TB_ScoreMaxLen.Text = "150"
                S.TB_RepMaxLen.Text = "60"
                S.CB_Ok.PerformClick()
            End Using
            ' The globals are zeroed after OK, so the asserts show that the next StartAnalyzer
            ' read the written file back.
            Set_ScoreLenMax = 0
            Set_RepLenMax = 0
            Using F = StartAnalyzer()
                Assert.Equal(150, Set_ScoreLenMax)
                Assert.Equal(60, Set_RepLenMax)
            End Using
        Finally
            File.WriteAllText(SettProc_CurrPath, Saved)
        End Try
    End Sub

End Class
