Imports RensaTra_Analyzer.My

''' <summary>Part 001's start, its settings and its job list files.</summary>
Public Class AnalyzerStartTests

    Private Shared Function StartMainForm() As Form1
        Dim App As New MyApplication
        App.GetType.GetMethod("OnCreateMainForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(App, Nothing)
        Dim F As Form1 = MyProject.Forms.Form1
        F.LastListFile = Path.Combine(NewTempDir(), "Joblist.txt")
        F.Show()
        Return F
    End Function

    <Fact>
    Public Sub StartCreatesForm1AndReadsTheSettings()
        Set_ScoreLenMax = 0
        Using F = StartMainForm()
            Assert.Same(F, MainForm)
            Assert.Equal(Read_SetArr(SettProc_CurrPath)(0), CDbl(Set_ScoreLenMax))
            Assert.True(Set_ScoreLenMax >= 30)
        End Using
    End Sub

    <Fact>
    Public Sub SaveListThenOpenListRoundTripsTheQueue()
        Using F = StartMainForm()
            VMA.Jobs.Clear()
            For Each Name In {"a.fasta", "b.gb"}
                Dim J = DefaultJob.Copy
                J.InpFilePath.Value = "/data/" & Name
                J.OutFilePath.Value = "/data/" & Path.ChangeExtension(Name, ".mir")
                J.WinSize.Value = 300
                VMA.Jobs.Add(J)
            Next
            Dim ListFile = Path.Combine(NewTempDir(), "list.txt")
            F.WriteListFile(ListFile)
            VMA.Jobs.Clear()
            F.ReadListFile(ListFile)

            Assert.Equal(2, VMA.Jobs.Count)
            Assert.Equal("/data/b.gb", VMA.Jobs(1).InpFilePath.Value)
            Assert.Equal(300, VMA.Jobs(0).WinSize.Value)
            Assert.Equal(2, F.ListView1.Items.Count)
            Assert.Contains(F.ListView1.Items(1).SubItems.Cast(Of ListViewItem.ListViewSubItem), Function(S) S.Text = "b.gb")
        End Using
    End Sub

    <Fact>
    Public Sub OpenListRefusesAFileWithoutItsHeader()
        Using F = StartMainForm()
            VMA.Jobs.Clear()
            VMA.Jobs.Add(DefaultJob.Copy)
            Dim ListFile = Path.Combine(NewTempDir(), "list.txt")
            File.WriteAllText(ListFile, "a.fasta" & vbTab & "a.mir" & vbCrLf)
            Dim Msgs = AnswerDialogs(Sub() F.ReadListFile(ListFile))

            Assert.Contains(Msgs, Function(M) M.Contains("not a Valid RensaTra List File"))
            Assert.Equal(1, VMA.Jobs.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsApplyWritesTheFileThatTheNextStartReads()
        Dim Saved = File.ReadAllText(SettProc_CurrPath)
        Try
            Using S As New Form_Settings
                S.Show()
                S.TB_ScoreMaxLen.Text = "150"
                S.TB_RepMaxLen.Text = "60"
                S.CB_Ok.PerformClick()
            End Using
            Set_ScoreLenMax = 0
            Set_RepLenMax = 0
            Using F = StartMainForm()
                Assert.Equal(150, Set_ScoreLenMax)
                Assert.Equal(60, Set_RepLenMax)
            End Using
        Finally
            File.WriteAllText(SettProc_CurrPath, Saved)
        End Try
    End Sub

End Class
