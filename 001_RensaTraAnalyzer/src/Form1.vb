' Main window of a batch tool that keeps a queue of jobs in VMA.Jobs and shows it in ListView1 row
' for row. Every add, edit, delete and move changes both in the same order, so a row index is also
' a job index. Go runs on a worker thread: it configures VMA.Settings from the Set_ values and
' calls VMA.Process. SState and SetState switch the controls between idle and running, and the
' Abort button suspends that thread while the user chooses what to do. The queue is saved as a
' tab-separated list file on close and reloaded at start. Two further routines reread a hairpin
' .mir file and regroup its hairpins into mains, subs and repeats.
Imports System.IO
Imports System.Threading


Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Path of the job list that Form1_Closing writes and ApplySettings reads back at the next
    ''' start, so the queue survives a restart. It sits in the ProgFiles folder beside the
    ''' executable.
    ''' </summary>
    Public LastListFile As String = IO.Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles\Joblist.txt")

    Public PAbort As Boolean = False

    ''' <summary>
    ''' Worker thread that runs Go. Button_Abort_Click suspends, resumes or aborts it.
    ''' </summary>
    Public TP1 As Threading.Thread

    ''' <summary>
    ''' True while TP1 is left suspended after the Abort dialog's Retry answer. The next Abort click
    ''' then resumes the thread instead of showing the dialog, and SetAbortButton shows "Paused"
    ''' meanwhile.
    ''' </summary>
    Public Paused As Boolean = False

    ''' <summary>
    ''' Direction for Timer_Move, set by the up or down button's MouseDown handler so each tick
    ''' repeats the same move.
    ''' </summary>
    Public Mup As Boolean

    ''' <summary>
    ''' Ticks since the move button was pressed. Timer_Move_Tick uses it to shorten the interval
    ''' while the button is held.
    ''' </summary>
    Public TCnt = 0

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Go runs on TP1 and passes SetState to the UI thread through Invoke. Cross-thread checks
        ' are turned off for the processing it starts.
        Control.CheckForIllegalCrossThreadCalls = False


        ' Counts the processes that carry this program's name. The running copy is one of them, so
        ' a second match means another instance is open, and this one closes before touching any
        ' state.
        Dim ProcCnt As Integer
        Dim p As Process

        For Each p In Process.GetProcesses
            If p.ProcessName = "RensaTra Analyzer.exe" OrElse p.ProcessName = "RensaTra Analyzer" Then
                ProcCnt += 1
                If ProcCnt > 1 Then
                    MsgBox("RensaTra Analyzer is already running.")
                    Me.Close()
                    Exit Sub
                End If
            End If
        Next

        ' Set only after the single-instance check, so Form1_Closing can tell a copy that closed
        ' during load from the real main window.
        MainForm = Me

        ' Fixes the culture so culture-aware parsing and formatting, such as IsNumeric in
        ' ReadListFile and the timestamp written to the log, behave the same on every machine.
        If Application.CurrentCulture.Name <> "en-US" Then
            Application.CurrentCulture = New Globalization.CultureInfo("en-US")
        End If

        ' Closes any shared reader or writer still open. Each may be Nothing or already closed;
        ' the resulting exception is ignored so the next close still runs.
        Try
            SR1.Close()
        Catch
        End Try

        Try
            SR2.Close()
        Catch
        End Try

        Try
            SW1.Close()
        Catch
        End Try

        Try
            SW2.Close()
        Catch
        End Try

        Try
            SW_HP1.Close()
        Catch
        End Try

        Try
            SW_HP2.Close()
        Catch
        End Try

        ApplySettings()

    End Sub

    Public Sub ApplySettings()
        ' Processing settings are loaded first. The job list is loaded only when the saved file
        ' exists, so a first start with no list leaves the queue as it is.
        Read_ProcSett(False)
        If File.Exists(LastListFile) = True Then
            ReadListFile(LastListFile)
        End If

    End Sub

    Private Sub Button_AddFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_AddFile.Click
        AddFile()
    End Sub

    Public Sub AddFile()

        ' OpenFileDialog1 can return several files. Cancel leaves the queue untouched.
        If OpenFileDialog1.ShowDialog <> DialogResult.OK Then Exit Sub

        InpFileArr = OpenFileDialog1.FileNames

        Dim OFPath As Object

        Dim V As Object

        Dim Newlist As New ArrayList

        Dim J As Job

        Dim JobOptionsF As Form_JopOptions

        Dim m As Integer

        With VMA.Jobs

            ' The output path is the input path with its extension changed to .mir; for example,
            ' C:\data\a.fa gives C:\data\a.mir. A file whose input and output pair is already
            ' queued is skipped, so adding the same file twice does not duplicate a job.
            For Each V In InpFileArr
                OFPath = System.IO.Path.ChangeExtension(V, ".mir")

                If VMA.Jobs.Count > 0 Then
                    For Each J In VMA.Jobs
                        If J.InpFilePath.Value = V AndAlso J.OutFilePath.Value = OFPath Then
                            GoTo Nextfile
                        End If
                    Next
                End If

                J = New Job(VMA)
                ' Each new job starts as a copy of DefaultJob, so it carries the default options,
                ' and then gets this analyzer and its two paths.
                J = DefaultJob.Copy

                J.MyAnalyzer = VMA
                J.InpFilePath.Value = V
                J.OutFilePath.Value = OFPath

                Newlist.Add(J)

Nextfile:
            Next


            ' When every chosen file is already queued, no options dialog appears.
            If Newlist.Count = 0 Then
                Exit Sub
            End If

            ' The options dialog edits the new jobs as a group. Cancel discards all of them, and
            ' none reach VMA.Jobs.
            JobOptionsF = New Form_JopOptions
            JobOptionsF.MyJoblist = Newlist
            If JobOptionsF.ShowDialog = DialogResult.Cancel Then
                Exit Sub
            End If

            ' m is the job count before the append, so Populate_JobListView(m) adds rows only for
            ' the new jobs. For example, with 3 queued and 2 added, it fills rows 3 and 4,
            ' counting from 0.
            m = .Count
            For Each J In JobOptionsF.MyJoblist
                .Add(J)
            Next

        End With

        Populate_JobListView(m)

    End Sub

    ''' <summary>
    ''' Redraws the existing rows for the given jobs, or for all jobs when none are given. A job's
    ''' row is found by its index in VMA.Jobs, which works because rows stay in queue order; jobs no
    ''' longer in VMA.Jobs are skipped. A column is matched by its header text: the fixed file and
    ''' score headers first, otherwise the category whose Text equals the header.
    ''' </summary>
    Public Sub Update_JobListview(Optional ByVal Joblist As ArrayList = Nothing)

        Dim i, col As Integer

        Dim J As Job

        Dim C As Job.Category

        ListView1.BeginUpdate()

        If IsNothing(Joblist) Then Joblist = VMA.Jobs

        For Each J In Joblist
            i = VMA.Jobs.IndexOf(J)
            If i < 0 Then GoTo Nxtfile

            ' Column 0 holds the row number, so cells start at column 1. The subitem index equals
            ' the column index because Populate_JobListView adds one subitem per column.
            For col = 1 To ListView1.Columns.Count - 1
                If ListView1.Columns.Item(col).Text = "Input File" Then
                    ListView1.Items.Item(i).SubItems(col).Text = System.IO.Path.GetFileName(J.InpFilePath.ToString)
                ElseIf ListView1.Columns.Item(col).Text = "Output File" Then
                    ListView1.Items.Item(i).SubItems(col).Text = System.IO.Path.GetFileName(J.OutFilePath.ToString)
                ElseIf ListView1.Columns.Item(col).Text = "Min. HP Score" Then
                    ListView1.Items.Item(i).SubItems(col).Text = J.MinRScore.ToString
                Else
                    For Each C In J.Categories
                        If ListView1.Columns.Item(col).Text = C.Text Then
                            ListView1.Items.Item(i).SubItems(col).Text = C.ToString
                        End If
                    Next
                End If
            Next
Nxtfile:

        Next

        ListView1.EndUpdate()

    End Sub

    ''' <summary>
    ''' Rebuilds every row from VMA.Jobs, as needed after a list file replaces the queue.
    ''' </summary>
    Public Sub Reset_JobListView()

        ListView1.BeginUpdate()

        ListView1.Items.Clear()

        Populate_JobListView()

        ListView1.EndUpdate()

    End Sub

    ''' <summary>
    ''' Appends one row per job from StartIndex to EndIndex. An EndIndex of 0 or past the end means
    ''' the last job, so the default call adds every job from StartIndex onward. An empty queue adds
    ''' nothing.
    ''' </summary>
    Public Sub Populate_JobListView(Optional ByVal StartIndex As Integer = 0, Optional ByVal EndIndex As Integer = 0)

        If VMA.Jobs.Count = 0 Then Exit Sub

        If EndIndex = 0 OrElse EndIndex > VMA.Jobs.Count - 1 Then
            EndIndex = VMA.Jobs.Count - 1
        End If

        Dim J As Job

        Dim i, run As Integer

        Dim ListItem As ListViewItem

        Dim ListSubItems As ListViewItem.ListViewSubItem

        Dim C As Job.Category

        For run = StartIndex To EndIndex
            J = VMA.Jobs.Item(run)

            ' The row text is its 1-based number, taken from the row count before the add.
            ListItem = ListView1.Items.Add(ListView1.Items.Count + 1)

            For i = 1 To ListView1.Columns.Count - 1
                ListSubItems = ListItem.SubItems.Add("")
                If ListView1.Columns.Item(i).Text = "Input File" Then
                    ListSubItems.Text = System.IO.Path.GetFileName(J.InpFilePath.ToString)
                ElseIf ListView1.Columns.Item(i).Text = "Output File" Then
                    ListSubItems.Text = System.IO.Path.GetFileName(J.OutFilePath.ToString)
                ElseIf ListView1.Columns.Item(i).Text = "Min. HP Score" Then
                    ListSubItems.Text = J.MinRScore.ToString
                Else
                    For Each C In J.Categories
                        If ListView1.Columns.Item(i).Text = C.Text Then
                            ListSubItems.Text = C.ToString
                        End If
                    Next
                End If
            Next

        Next

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ' Editing, deleting and reordering run only while SState is 0, that is, when no processing
        ' is running.
        If SState = 0 Then
            EditFiles()
        End If
    End Sub

    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp
        If SState = 0 Then
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ContextMenu1.Show(ListView1, New Point(e.X, e.Y))
            End If
        End If
    End Sub

    Private Sub CMI_Del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMI_Del.Click

        If SState <> 0 Then Exit Sub

        DelLVItems()

        System.Windows.Forms.SendKeys.Send("{ESC}")

    End Sub

    Private Sub CMI_Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMI_Edit.Click

        If SState <> 0 Then Exit Sub

        EditFiles()

        System.Windows.Forms.SendKeys.Send("{ESC}")

    End Sub

    Private Sub FMI_AddFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FMI_AddFile.Click
        If SState <> 0 Then Exit Sub
        AddFile()
    End Sub

    Private Sub FMI_DeleteFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FMI_DeleteFile.Click
        If SState <> 0 Then Exit Sub
        DelLVItems()
    End Sub

    Public Sub EditFiles()

        ' Uses each selected row index as the VMA.Jobs index and passes those jobs to the options
        ' dialog. Unless the dialog is cancelled, only those rows are redrawn afterwards.
        If ListView1.SelectedIndices.Count = 0 Then Exit Sub

        Dim i As Integer

        Dim JobOptionsF As Form_JopOptions

        Dim Joblist As New ArrayList()

        For Each i In ListView1.SelectedIndices
            Joblist.Add(VMA.Jobs.Item(i))
        Next

        JobOptionsF = New Form_JopOptions
        JobOptionsF.MyJoblist = Joblist

        If JobOptionsF.ShowDialog = DialogResult.Cancel Then Exit Sub

        Update_JobListview(Joblist)

    End Sub

    Private Sub FMI_EditFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FMI_EditFile.Click
        If SState <> 0 Then Exit Sub
        EditFiles()
    End Sub

    ''' <summary>
    ''' Moves each selected job and its row one place up or down, changing VMA.Jobs and LV together
    ''' so rows and jobs stay aligned.
    ''' </summary>
    Public Sub CB_MoveItem(ByVal LV As ListView, ByVal Mup As Boolean)

        If LV.SelectedIndices.Count = 0 Then Exit Sub

        LV.BeginUpdate()

        Dim LVItem As ListViewItem

        Dim J As Job

        Dim i As Integer

        Dim Si(LV.SelectedIndices.Count - 1) As Integer

        Dim SIn() As Integer

        LV.SelectedIndices.CopyTo(Si, 0)

        ' Items are ordered ascending for up and descending for down, so the item nearest the edge
        ' is handled first and frees the slot the next one needs.
        Array.Sort(Si)

        If Mup = False Then Array.Reverse(Si)

        SIn = Si.Clone

        Dim Incr As Integer

        If Mup = True Then
            Incr = -1
        Else
            Incr = 1
        End If

        ' Each target is one step away, clamped to the list. A target equal to the previous item's
        ' target means that item was blocked at the edge, so this one stays put too. With rows 0
        ' and 1 moving up, row 0 clamps from -1 to 0, row 1's target 0 matches, so it keeps 1 and
        ' nothing moves. With rows 1, 2 and 5 of 6 moving up, the targets are 0, 1 and 4.
        For i = 0 To UBound(SIn)
            SIn(i) = Si(i) + Incr
            If SIn(i) < 0 Then
                SIn(i) = 0
            ElseIf SIn(i) > VMA.Jobs.Count - 1 Then
                SIn(i) = VMA.Jobs.Count - 1
            End If
            If i > 0 Then
                If SIn(i) = SIn(i - 1) Then
                    SIn(i) = Si(i)
                End If
            End If
        Next

        For i = 0 To UBound(Si)

            ' A remove followed by an insert shifts the job and its row by one place. Items
            ' already at their target are left alone.
            If Si(i) <> SIn(i) Then
                J = VMA.Jobs.Item(Si(i))
                VMA.Jobs.RemoveAt(Si(i))
                VMA.Jobs.Insert(SIn(i), J)

                LVItem = LV.Items.Item(Si(i))
                LV.Items.RemoveAt(Si(i))
                LV.Items.Insert(SIn(i), LVItem)
            End If

        Next

        ' Renumbers all rows and reselects the moved items at their new places, so a repeated move
        ' while the button is held carries the same selection.
        For i = 0 To LV.Items.Count - 1
            LV.Items(i).Text = i + 1
            If Array.IndexOf(SIn, i) >= 0 Then
                LV.Items.Item(i).Selected = True
            Else
                LV.Items.Item(i).Selected = False
            End If
        Next

        ' Scrolls to the moved item that was handled first, the one nearest the edge.
        LV.Items.Item(SIn(0)).EnsureVisible()

        LV.EndUpdate()

    End Sub

    ''' <summary>
    ''' Row numbers are the index plus one, rewritten after deletes and moves.
    ''' </summary>
    Public Sub SetLVNumbers()
        Dim LVitem As ListViewItem
        For Each LVitem In ListView1.Items
            LVitem.SubItems(0).Text = LVitem.Index + 1
        Next
    End Sub

    Public Sub DelLVItems()
        If ListView1.SelectedIndices.Count = 0 Then Exit Sub

        Dim i As Integer

        Dim LVItem As ListViewItem

        Dim Si(ListView1.SelectedIndices.Count - 1) As Integer

        ListView1.SelectedIndices.CopyTo(Si, 0)

        Array.Sort(Si)

        ' Jobs are removed from the highest index down, so each removal leaves the lower indices
        ' valid. With rows 1 and 3 selected, removing 1 first would shift the job at 3 down to 2.
        For i = UBound(Si) To 0 Step -1
            VMA.Jobs.RemoveAt(Si(i))
        Next

        For Each LVItem In ListView1.SelectedItems
            LVItem.Remove()
        Next

        ' The selected rows are gone by now, so the remaining rows are renumbered from 1.
        SetLVNumbers()

    End Sub

    Private Sub Button_Go_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Go.Click

        ' Nothing starts on an empty queue. The stop-after-job flag left by an earlier run is
        ' cleared.
        If VMA.Jobs.Count = 0 Then Exit Sub
        Abort_AfterCurrentJob = False
        Button_Abort.Enabled = True

        ' Go runs on its own thread so the window stays responsive. TP1 keeps the reference for
        ' the Abort button.
        TP1 = New System.Threading.Thread(AddressOf Go)
        TP1.Start()

    End Sub

    Private Sub Button_DelFIle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_DelFIle.Click
        DelLVItems()
    End Sub

    Private Sub Button_EditFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_EditFile.Click
        EditFiles()
    End Sub

    Private Sub CB_ClearList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_ClearList.Click
        ' Rows and jobs are cleared together, keeping them aligned.
        ListView1.Items.Clear()
        VMA.Jobs.Clear()
    End Sub

    Private Sub CMI_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMI_SelectAll.Click
        Dim LVitem As ListViewItem

        If SState <> 0 Then Exit Sub

        For Each LVitem In ListView1.Items
            LVitem.Selected = True
        Next

    End Sub

    Public Sub SetAbortButton()
        ' Paused takes precedence over a pending stop-after-job; otherwise the button returns to
        ' its plain Abort look.
        If Paused Then
            Button_Abort.Text = "Paused"
            Button_Abort.BackColor = Color.LightPink
        ElseIf Abort_AfterCurrentJob Then
            Button_Abort.Text = "Aborting After Job"
            Button_Abort.BackColor = Color.LightPink
        Else
            Button_Abort.Text = "Abort"
            Button_Abort.BackColor = SystemColors.Control
        End If

    End Sub

    Private Sub Button_Abort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Abort.Click

        ' With no worker thread, or a finished one, the click does nothing. While paused, the
        ' click only resumes.
        If Not IsNothing(TP1) Then
            If TP1.IsAlive = False Then Exit Sub

            Dim p As Process

            If Paused = True Then
                Paused = False
                SetAbortButton()
                TP1.Resume()
                Exit Sub
            End If

            ' The worker is suspended while the user chooses, so processing halts at once whatever
            ' step it is in.
            TP1.Suspend()

            Dim AbortF As New Form_Abort
            AbortF.ShowDialog()

            ' Cancel resumes as before. Yes resumes but sets Abort_AfterCurrentJob, so the run
            ' ends after the current job. Retry leaves the thread suspended and marks it Paused.
            ' Abort stops it at once, and any other result simply resumes.
            If AbortF.DialogResult = DialogResult.Cancel Then
                Abort_AfterCurrentJob = False
                SetAbortButton()
                TP1.Resume()
            ElseIf AbortF.DialogResult = DialogResult.Yes Then
                Abort_AfterCurrentJob = True
                SetAbortButton()
                TP1.Resume()
            ElseIf AbortF.DialogResult = DialogResult.Retry Then
                Paused = True
                SetAbortButton()
            ElseIf AbortF.DialogResult = DialogResult.Abort Then
                Abort_AfterCurrentJob = False
                SetAbortButton()
                ' The thread is resumed before Abort because Thread.Abort raises
                ' ThreadStateException on a suspended thread.
                TP1.Resume()
                TP1.Abort()

                ' After an immediate abort, the streams the job may have open are closed, ignoring
                ' any already closed or never opened.
                Try
                    SR1.Close()
                Catch
                End Try

                Try
                    SR2.Close()
                Catch
                End Try

                Try
                    SW1.Close()
                Catch

                End Try

                Try
                    SW2.Close()
                Catch

                End Try

                Try
                    SW_HP1.Close()
                Catch
                End Try

                Try
                    SW_HP2.Close()
                Catch
                End Try

                ' Kills the external folding processes the run may have left behind, matching
                ' either spelling of the process name. A failed kill is ignored.
                For Each p In Process.GetProcesses

                    If p.ProcessName = "RNAFold" Or p.ProcessName = "RNAfold" Then
                        Try
                            p.Kill()
                            p.Dispose()
                        Catch ex As Exception
                        End Try
                    End If
                Next

                ' Empties the two temporary folders under ProgFiles. An error stops the cleanup of
                ' that folder only.
                Try
                    Dim f As String
                    For Each f In Directory.GetFiles(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles\SeqFiles"))
                        File.Delete(f)
                    Next
                Catch ex As Exception
                End Try

                Try
                    Dim f As String
                    For Each f In Directory.GetFiles(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles\RNAFold\TempFiles"))
                        File.Delete(f)
                    Next

                Catch ex As Exception
                End Try

                TextBox_Prog.AppendText(vbCrLf + vbCrLf + vbCrLf + Now() + vbTab + "Processing aborted by User")

                ' SState is reset here because the aborted Go never reaches its own reset.
                ' SetState then re-enables the controls.
                SState = 0

                SetState()

            Else
                SetAbortButton()
                TP1.Resume()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Clears the progress display and marks every row whose status is not New, Done or Error as
    ''' Aborted. It then enables or disables controls for SState (0 idle, otherwise running). The
    ''' worker thread runs it on the UI thread through Invoke.
    ''' </summary>
    Public Sub SetState()
        If InvokeRequired Then Invoke(New MethodInvoker(AddressOf SetState)) : Exit Sub

        Dim run As Integer

        Dim M As MenuItem

        Label_RTT_h.Text = ""
        Label_RTT_m.Text = ""
        Label_RTT_s.Text = ""
        Label_RTF_h.Text = ""
        Label_RTF_m.Text = ""
        Label_RTF_s.Text = ""
        Label_ETT_h.Text = ""
        Label_ETT_m.Text = ""
        Label_ETT_s.Text = ""
        Label_ETF_h.Text = ""
        Label_ETF_m.Text = ""
        Label_ETF_s.Text = ""
        Label_ETA.Text = ""
        Label_CurrTask.Text = ""
        ProgressBar_Task.Value = 0
        ProgressBar_Total.Value = 0
        Label_FileProgress.Text = ""
        Label_TotalProgress.Text = ""

        For run = 1 To ListView1.Items.Count
            ListView1.Items(run - 1).BackColor = Color.White
            ListView1.Items(run - 1).ForeColor = Color.Black
            ListView1.Items(run - 1).Selected = False
            If ListView1.Items(run - 1).SubItems(1).Text <> "New" And _
                ListView1.Items(run - 1).SubItems(1).Text <> "Done" And _
                ListView1.Items(run - 1).SubItems(1).Text <> "Error" Then
                ListView1.Items(run - 1).SubItems(1).Text = "Aborted"
            End If
        Next

        If SState = 0 Then
            For Each M In MainMenu1.MenuItems
                M.Enabled = True
            Next

            Button_Go.Enabled = True
            Button_Abort.Enabled = False
            Button_AddFile.Enabled = True
            Button_EditFile.Enabled = True
            Button_DelFIle.Enabled = True
            CB_MoveFileUp.Enabled = True
            CB_MoveFileDown.Enabled = True
            CB_ClearList.Enabled = True

            If ListView1.Items.Count > 0 Then
                ListView1.Items(0).EnsureVisible()
            End If

            ' When BackupDir is set, the current drive and directory move to it, using its first
            ' character as the drive letter. Errors such as a missing folder are ignored.
            If Not BackupDir = "" Then
                Try
                    ChDrive(Mid(BackupDir, 1, 1))
                    ChDir(BackupDir)

                Catch
                End Try
            End If

        Else
            For Each M In MainMenu1.MenuItems
                M.Enabled = False
            Next

            Button_Go.Enabled = False
            Button_Abort.Enabled = True
            Button_AddFile.Enabled = False
            Button_EditFile.Enabled = False
            Button_DelFIle.Enabled = False
            CB_MoveFileUp.Enabled = False
            CB_MoveFileDown.Enabled = False
            CB_ClearList.Enabled = False
        End If

        SetAbortButton()

        ' Lets the window process pending messages so the cleared labels and switched buttons are
        ' drawn before control returns.
        System.Windows.Forms.Application.DoEvents()

    End Sub

    Private Sub FMI_SaveList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FMI_SaveList.Click

        ' Saving needs an idle state and at least one row.
        If SState <> 0 Then Exit Sub
        If ListView1.Items.Count = 0 Then Exit Sub
        If SaveFileListDialog.ShowDialog <> DialogResult.OK Then Exit Sub

        WriteListFile(SaveFileListDialog.FileName)

    End Sub

    ''' <summary>
    ''' Reads a list file in the format WriteListFile produces. The first line must be the exact
    ''' header, then each line holds one job's category values in category order, separated by tabs.
    ''' A wrong header leaves the current queue untouched. Numeric fields are stored as numbers
    ''' through Val and the rest as text; for example, "A&lt;tab&gt;12" sets the first category to
    ''' "A" and the second to 12.
    ''' </summary>
    Public Sub ReadListFile(ByVal ListFilePath As String)

        SR1 = New StreamReader(ListFilePath)

        Dim Properties() As String

        Dim Line As String = SR1.ReadLine

        If IsNothing(Line) OrElse Line <> ">RensaTra Analyzer File List" Then
            MsgBox("The Selected File is not a Valid RensaTra List File.")
            SR1.Close()
            Exit Sub
        End If

        ' The queue is replaced only after the header check passes.
        VMA.Jobs = New ArrayList()

        Dim J As Job

        Dim i As Integer

        Line = SR1.ReadLine

        While Not IsNothing(Line)

            Properties = Split(Line, vbTab)

            J = New Job(VMA)

            For i = 0 To UBound(J.Categories)
                If IsNumeric(Properties(i)) Then
                    J.Categories(i).Value = Val(Properties(i))
                Else
                    J.Categories(i).Value = Properties(i)
                End If
            Next
            VMA.Jobs.Add(J)
            Line = SR1.ReadLine
        End While

        SR1.Close()

        ' Rows are rebuilt from the new queue.
        Reset_JobListView()

    End Sub

    ''' <summary>
    ''' Writes the header line, then one line per job with its category values joined by tabs. An
    ''' empty queue writes only the header.
    ''' </summary>
    Public Sub WriteListFile(ByVal ListFilePath As String)

        SW1 = New StreamWriter(ListFilePath)

        SW1.WriteLine(">RensaTra Analyzer File List")

        Dim Line As String

        Dim J As Job

        Dim C As Job.Category

        If VMA.Jobs.Count > 0 Then
            For Each J In VMA.Jobs
                Line = ""
                For Each C In J.Categories
                    If Line <> "" Then
                        Line = Line + vbTab
                    End If
                    Line = Line & C.Value
                Next
                SW1.WriteLine(Line)
            Next
        End If

        SW1.Close()

    End Sub

    Private Sub FMI_LoadList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FMI_LoadList.Click
        If SState <> 0 Then Exit Sub
        If OpenFileListDialog.ShowDialog <> DialogResult.OK Then Exit Sub
        ReadListFile(OpenFileListDialog.FileName)
    End Sub

    Private Sub CMI_MoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMI_MoveUp.Click
        If SState <> 0 Then Exit Sub
        CB_MoveItem(ListView1, True)
    End Sub

    Private Sub CMI_MoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMI_MoveDown.Click
        If SState <> 0 Then Exit Sub
        CB_MoveItem(ListView1, False)
    End Sub

    Private Sub FMEdit_Settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FMEdit_Settings.Click

        If SState <> 0 Then Exit Sub
        Dim SettingsF As New Form_Settings
        SettingsF.ShowDialog()

    End Sub

    ''' <summary>
    ''' Runs on TP1. Settings are rebuilt from the current Set_ values on each run, so changes made
    ''' in the settings dialog apply to the next Go. VMA.Process blocks this thread until processing
    ''' ends; then SState returns to 0 and the controls come back.
    ''' </summary>
    Private Sub Go()

        SState = 1

        SetState()

        VMA.Settings = New RensaTraAnalyzer.RensaTraSettings
        VMA.Settings.MaxRepLen = Set_RepLenMax
        VMA.Settings.MaxSubLen = Set_SubLenMax
        VMA.Settings.MaxScoreLen = Set_ScoreLenMax
        VMA.Settings.noLP = True
        VMA.Settings.BatchSize = Set_BatchSize

        VMA.Process()

        SState = 0

        SetState()

    End Sub

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' A copy that closes during load never became the main form, so it leaves the saved list
        ' and temporary files alone.
        If MainForm IsNot Me Then Exit Sub

        ' Saves the queue to LastListFile so ApplySettings restores it at the next start, then
        ' empties the temporary folders as the Abort path does.
        WriteListFile(LastListFile)


        Try
            Dim f As String

            For Each f In Directory.GetFiles(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles\SeqFiles"))
                File.Delete(f)
            Next

        Catch ex As Exception
        End Try

        Try
            Dim f As String

            For Each f In Directory.GetFiles(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles\RNAFold\TempFiles"))
                File.Delete(f)
            Next

        Catch ex As Exception
        End Try

    End Sub

    Private Sub CB_MoveFileUp_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CB_MoveFileUp.MouseDown

        ' Pressing the button moves once immediately. Timer_Move then repeats the move while the
        ' button is held, first after 1000 ms, and MouseUp stops it.
        Mup = True

        Call CB_MoveItem(ListView1, Mup)

        TCnt = 0
        Timer_Move.Interval = 1000
        Timer_Move.Start()

    End Sub

    Private Sub CB_MoveFileUp_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CB_MoveFileUp.MouseUp
        Timer_Move.Stop()
    End Sub

    Private Sub CB_MoveFileDown_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CB_MoveFileDown.MouseDown

        Mup = False

        Call CB_MoveItem(ListView1, Mup)

        Timer_Move.Interval = 1000

        TCnt = 0

        Timer_Move.Start()

    End Sub

    Private Sub CB_MoveFileDown_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CB_MoveFileDown.MouseUp
        Timer_Move.Stop()
    End Sub

    Private Sub Timer_Move_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_Move.Tick

        ' Acceleration: the first tick comes after 1000 ms and sets 200 ms, ticks 2 to 10 follow
        ' every 200 ms, and the tenth sets 100 ms from then on. Holding for 3 s gives 13 moves:
        ' one on press, one at 1 s, nine more by 2.8 s and two at 100 ms steps.
        TCnt += 1
        If TCnt = 1 Then
            Timer_Move.Interval = 200
        ElseIf TCnt = 10 Then
            Timer_Move.Interval = 100
        End If

        Call CB_MoveItem(ListView1, Mup)

    End Sub

    ''' <summary>
    ''' Moves all selected jobs and their rows to the top or bottom, keeping their relative order,
    ''' then selects the block at its new place.
    ''' </summary>
    Private Sub MoveTo(ByVal ToTop As Boolean)

        ListView1.BeginUpdate()

        Dim J As Job

        Dim LVitem As ListViewItem

        Dim NumSel As Integer = ListView1.SelectedIndices.Count

        Dim InsPos As Integer

        Dim j1 As Integer

        Dim j2 As Integer

        Dim Si(ListView1.SelectedIndices.Count - 1) As Integer

        ' InsPos is where each item is inserted, and rows j2 to j1 are selected afterwards. To the
        ' top, items are taken last first and each is inserted at 0: rows 2 and 4 of 6 end as r2,
        ' r4, r0, r1, r3, r5, with rows 0 and 1 selected. To the bottom, items go first first into
        ' the last slot, ending with r2 and r4 in rows 4 and 5.
        If ToTop = True Then
            InsPos = 0
            j2 = 0
            j1 = NumSel - 1
        Else
            InsPos = VMA.Jobs.Count - 1
            j2 = InsPos - NumSel + 1
            j1 = InsPos
        End If
        Dim i As Integer

        ListView1.SelectedIndices.CopyTo(Si, 0)

        Array.Sort(Si)

        Dim Li(ListView1.SelectedIndices.Count - 1) As ListViewItem

        ListView1.SelectedItems.CopyTo(Li, 0)

        Array.Sort(Si, Li)

        If ToTop = True Then Array.Reverse(Li)

        For Each LVitem In Li
            ' The job is looked up by the row's index before the row moves and is then moved to
            ' the same place, so VMA.Jobs keeps matching the rows.
            J = VMA.Jobs.Item(ListView1.Items.IndexOf(LVitem))
            ListView1.Items.Remove(LVitem)
            ListView1.Items.Insert(InsPos, LVitem)

            VMA.Jobs.Remove(J)
            VMA.Jobs.Insert(InsPos, J)
        Next

        For i = j2 To j1
            ListView1.Items(i).Selected = True
        Next

        ListView1.Items(InsPos).EnsureVisible()

        ListView1.EndUpdate()

        SetLVNumbers()

    End Sub
    Private Sub CMI_MoveTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMI_MoveTop.Click

        MoveTo(True)

    End Sub

    Private Sub CMI_MoveBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMI_MoveBottom.Click
        MoveTo(False)
    End Sub

    Private Sub ContextMenu_Log_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu_Log.Popup

        Dim M As MenuItem

        ' Log menu items are enabled only while the log has text.
        For Each M In ContextMenu_Log.MenuItems
            If TextBox_Prog.Text = "" Then
                M.Enabled = False
            Else
                M.Enabled = True
            End If
        Next
    End Sub

    Private Sub CTLog_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CTLog_Save.Click

        Dim Sdiag As New Windows.Forms.SaveFileDialog
        Sdiag.Filter = "Text Files (*.txt)|*.txt"
        Sdiag.FileName = "RensatraLog.txt"

        If Sdiag.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

        Dim SW As New StreamWriter(Sdiag.FileName)
        SW.WriteLine(TextBox_Prog.Text)
        SW.Close()

    End Sub

    Private Sub CTLog_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CTLog_Clear.Click
        TextBox_Prog.Text = ""
    End Sub

    Private Sub CTLog_SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CTLog_SelAll.Click
        TextBox_Prog.SelectAll()
    End Sub

    ''' <summary>
    ''' Selects the next occurrence of the asked text after the current selection, case ignored,
    ''' and starts again from the top when there is none below.
    ''' </summary>
    Private Sub CTLog_Find_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CTLog_Find.Click
        Dim FindStr As String = InputBox("Find in log:", "Find")
        If FindStr = "" Then Exit Sub
        ' The search starts just after the current selection, so repeated finds step forward. For
        ' example, with 5 characters selected from position 10, it starts at 15.
        Dim Pos As Integer = TextBox_Prog.Text.IndexOf(FindStr, TextBox_Prog.SelectionStart + TextBox_Prog.SelectionLength, StringComparison.OrdinalIgnoreCase)
        If Pos < 0 Then Pos = TextBox_Prog.Text.IndexOf(FindStr, StringComparison.OrdinalIgnoreCase)
        If Pos < 0 Then MsgBox("""" & FindStr & """ was not found.") : Exit Sub
        TextBox_Prog.Focus()
        TextBox_Prog.Select(Pos, FindStr.Length)
        TextBox_Prog.ScrollToCaret()
    End Sub

    Private Sub FMHelp_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FMHelp_About.Click
        Dim FilePath As String = IO.Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles/About.txt")
        ' The version is shown as major.minor from the executing assembly, for example 2.3. The
        ' about text comes from About.txt when that file exists.
        Dim MajVer As String = Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major.ToString
        Dim MinVer As String = Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor.ToString

        Dim A As New Form_About

        A.Text = "About RensaTra Analyzer"
        A.Label_ProgName.Text = "RensaTra Analyzer"
        A.Label_VersionNumber.Text = MajVer + "." + MinVer
        A.Label_AuthorName.Text = "John Doe"

        Dim SR1 As StreamReader

        If IO.File.Exists(FilePath) = True Then
            SR1 = New StreamReader(FilePath)
            A.TextBox_About.Text = SR1.ReadToEnd
            SR1.Close()
        End If

        A.ShowDialog()

    End Sub

    Private Sub FMHelp_HelpFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FMHelp_HelpFile.Click

        Dim FilePath As String = IO.Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles/Help.txt")
        Dim SR1 As StreamReader

        ' Help opens only when Help.txt exists. The window is resizable and opens at 700 by 450,
        ' and the reader is closed after the window closes.
        If IO.File.Exists(FilePath) = True Then
            SR1 = New StreamReader(FilePath)

            Dim H As New Form_Info
            H.Text = "RensaTra Analyzer Help"
            H.FormBorderStyle = FormBorderStyle.Sizable
            H.Icon = Me.Icon
            H.Width = 700
            H.Height = 450

            H.TextBox_Info.Text = SR1.ReadToEnd

            H.ShowDialog()
            SR1.Close()

        End If

    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        Exit Sub

    End Sub

    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

        Exit Sub

    End Sub

    ''' <summary>
    ''' Asks for a .mir file and a save name, then keeps only the hairpins that pass the score and
    ''' size filters, with the minimum size fixed at 50. The kept hairpins are renumbered and
    ''' grouped into mains, subs and repeats, and the result is written under a name carrying the
    ''' current length settings.
    ''' </summary>
    Public Sub ReFilterClassify()

        Dim i As Integer

        Dim OFD As New OpenFileDialog
        OFD.Filter = "RensaTra Files (*.mir)|*.mir"

        If OFD.ShowDialog = DialogResult.Cancel Then Exit Sub

        Dim NV As New RensaTraFile
        NV.RensaTraFilePath = OFD.FileName
        NV.Read_RensaTraFile()

        Dim SFD As New SaveFileDialog
        ' The default save name is the source name plus "ReRep.mir" in the same folder. A settings
        ' suffix is added to it later.
        SFD.FileName = Path.Combine(Path.GetDirectoryName(NV.RensaTraFilePath), Path.GetFileNameWithoutExtension(NV.RensaTraFilePath) + "ReRep.mir")

        If SFD.ShowDialog = DialogResult.Cancel Then Exit Sub

        NV.RensaTraFilePath = SFD.FileName

        ' The current length settings replace the file's own, and they also form the output name.
        NV.Properties.MaxScoreLen = Set_ScoreLenMax
        NV.Properties.MaxRepLen = Set_RepLenMax
        NV.Properties.MaxSubLen = Set_SubLenMax

        Dim OldVFile As RensaTraFile
        ' The clone keeps the original hairpins to read from while NV's list is emptied and
        ' refilled.
        OldVFile = NV.Clone

        Dim h1, h2, NewHP As RensaTraFile.Hairpin

        NV.Hairpins = Nothing

        NV.Properties.MinHPSize = 50

        Dim j As Integer

        Dim FiltCnt As Integer

        Dim HPNum As Integer

        ' Keeps a hairpin when RefScore is at least MinRScore, Size is at least 50 and, when
        ' MaxHPSize is not 0, Size is at most MaxHPSize. Kept hairpins are renumbered from 1 in
        ' their original order, with names, class and links cleared. For example, well-scoring
        ' sizes 40, 60 and 80 with MaxHPSize 0 keep the 60 and 80 as numbers 1 and 2.
        For i = 0 To OldVFile.Hairpins.GetUpperBound(0)
            h1 = OldVFile.Hairpins(i)
            If h1.RefScore < NV.Properties.MinRScore Then
                FiltCnt += 1
            ElseIf h1.Size < NV.Properties.MinHPSize Then
                FiltCnt += 1
            ElseIf NV.Properties.MaxHPSize <> 0 AndAlso h1.Size > NV.Properties.MaxHPSize Then
                FiltCnt += 1
            Else
                If h1.Size >= NV.Properties.MinHPSize Then
                    HPNum = HPNum + 1
                    h1.Number = HPNum
                    h1.Name = ""
                    h1.HPClass = ""
                    h1.Parent = Nothing
                    h1.Sub_HPs = Nothing
                    h1.Repeat_HPs = Nothing
                    h1.RepStr = ""
                    h1.SubStr = ""
                    h1.SetCompData()

                    NewHP = NV.AddHairpin(h1)
                End If
            End If

        Next

        Dim a, b As Integer
        Dim FDnum, FRnum As Integer
        Dim FDS, RevFDS, FRS, RevFRS As Integer
        Dim naStr As String

        a = 0
        b = 0
        FDnum = 0
        FRnum = 0
        RevFDS = 0
        FDS = 0
        RevFRS = 0
        FRS = 0


        ' The output name gets "_MaxScoreLen_MaxRepLen_MaxSubLen" added. For example, "xReRep.mir"
        ' with 30, 40 and 50 becomes "xReRep_30_40_50.mir" in the same folder.
        naStr = NV.Properties.MaxScoreLen & "_" & NV.Properties.MaxRepLen & "_" & NV.Properties.MaxSubLen
        NV.RensaTraFilePath = Path.Combine(Path.GetDirectoryName(SFD.FileName), Path.GetFileNameWithoutExtension(SFD.FileName) + "_" & naStr & ".mir")

        ' When no hairpin survives the filter, NV.Hairpins stays Nothing and no file is written.
        If IsNothing(NV.Hairpins) = False Then

            ' Every hairpin's name, class, parent and links are cleared, and SetCompData runs on
            ' each before the grouping loop compares any of them.
            For i = 0 To NV.Hairpins.GetUpperBound(0)

                h1 = NV.Hairpins(i)
                h1.Name = ""
                h1.HPClass = ""
                h1.Parent = Nothing
                h1.Sub_HPs = Nothing
                h1.Repeat_HPs = Nothing
                h1.SetCompData()

            Next

            ' Grouping pass in list order. A hairpin that fails the filters is not made a main. An
            ' unnamed one becomes a main "MM", named MD1, MD2 and so on when Orientation is 0, and
            ' MR1, MR2 and so on otherwise. One already named by an earlier hairpin keeps its name
            ' and class.
            For i = 0 To NV.Hairpins.GetUpperBound(0)
                h1 = NV.Hairpins(i)

                If h1.RefScore < NV.Properties.MinRScore Then
                    FiltCnt = FiltCnt + 1
                    GoTo nHP2
                ElseIf h1.Size < NV.Properties.MinHPSize Then
                    FiltCnt = FiltCnt + 1
                    GoTo nHP2
                ElseIf NV.Properties.MaxHPSize <> 0 AndAlso h1.Size > NV.Properties.MaxHPSize Then
                    FiltCnt = FiltCnt + 1
                    GoTo nHP2
                End If

                If h1.Name = "" Then

                    h1.HPClass = "MM"
                    If h1.Orientation = 0 Then
                        FDnum += 1
                        h1.Name = "MD" & FDnum
                    Else
                        FRnum += 1
                        h1.Name = "MR" & FRnum
                    End If
                End If

                ' a and b number only this hairpin's repeats and subs, so they restart for each
                ' h1.
                a = 0
                b = 0
                For j = i + 1 To NV.Hairpins.GetUpperBound(0)

                    h2 = NV.Hairpins(j)

                    If h1.RefScore < NV.Properties.MinRScore Then
                        Continue For
                    End If

                    If h1.Size < NV.Properties.MinHPSize Then Continue For

                    If NV.Properties.MaxHPSize <> 0 AndAlso h1.Size > NV.Properties.MaxHPSize Then Continue For

                    ' Only later hairpins of the same orientation are compared.
                    If h2.Orientation <> h1.Orientation Then Continue For

                    ' Same apex position: h2 becomes a sub of h1 when h1's SubComp_FoldStr
                    ' contains h2's. It is named after h1 with _S and a number, and gets class MS
                    ' under a main or RS under a repeat. Subs do not gather subs of their own.
                    If h2.ApexPosAbs = h1.ApexPosAbs Then

                        If h1.HPClass = "MS" OrElse h1.HPClass = "RS" Then
                            Continue For
                        End If

                        If InStr(h1.SubComp_FoldStr, h2.SubComp_FoldStr) > 0 Then
                            b = b + 1
                            If h1.Orientation = 0 Then
                                RevFDS += 1
                            Else
                                RevFRS += 1
                            End If
                            h2.Name = h1.Name & "_S" & b
                            If h1.HPClass = "MM" Then
                                h2.HPClass = "MS"
                            ElseIf h1.HPClass = "RM" Then
                                h2.HPClass = "RS"
                            End If
                            h2.Parent = h1
                            h1.AddSubHP(h2)
                        End If

                        Continue For

                    Else
                        ' Different apex: only a main can claim an unclassified hairpin as a
                        ' repeat, and only when both comparison strings match exactly. The link
                        ' goes both ways, and the new "RM" is later taken as h1 and can gather its
                        ' own "RS" subs. For example, MD1 claims a match as MD1_R1, whose
                        ' same-apex sub becomes MD1_R1_S1.
                        If h1.HPClass = "MM" AndAlso h2.HPClass = "" Then
                            If h2.RepComp_FoldStr = h1.RepComp_FoldStr AndAlso h2.RepComp_Seq = h1.RepComp_Seq Then
                                a = a + 1
                                h2.HPClass = "RM"
                                h2.Name = h1.Name & "_R" & a
                                If h1.Orientation = 0 Then
                                    FDS += 1
                                Else
                                    FRS += 1
                                End If
                                h1.AddRepHP(h2)
                                h2.AddRepHP(h1)
                            End If

                        End If
                    End If

                Next
nHP2:
            Next

            NV.Write_RensaTraFile(False)

        End If

    End Sub

    ''' <summary>
    ''' Regroups the hairpins of a chosen .mir file the same way as ReFilterClassify, but keeps
    ''' every hairpin with its number and uses the file's own minimum size. Hairpins that fail the
    ''' filters get no main name of their own. The output name carries the same settings suffix.
    ''' </summary>
    Public Sub ReClassify()

        Dim i As Integer

        Dim OFD As New OpenFileDialog
        OFD.Filter = "RensaTra Files (*.mir)|*.mir"

        If OFD.ShowDialog = DialogResult.Cancel Then Exit Sub

        Dim NV As New RensaTraFile
        NV.RensaTraFilePath = OFD.FileName
        NV.Read_RensaTraFile()

        Dim SFD As New SaveFileDialog
        SFD.FileName = Path.Combine(Path.GetDirectoryName(NV.RensaTraFilePath), Path.GetFileNameWithoutExtension(NV.RensaTraFilePath) + "ReRep.mir")

        If SFD.ShowDialog = DialogResult.Cancel Then Exit Sub

        NV.RensaTraFilePath = SFD.FileName

        NV.Properties.MaxScoreLen = Set_ScoreLenMax
        NV.Properties.MaxRepLen = Set_RepLenMax
        NV.Properties.MaxSubLen = Set_SubLenMax

        Dim h1, h2 As RensaTraFile.Hairpin

        Dim j As Integer

        Dim FiltCnt As Integer

        Dim a, b As Integer
        Dim FDnum, FRnum As Integer
        Dim FDS, RevFDS, FRS, RevFRS As Integer
        Dim naStr As String

        a = 0
        b = 0
        FDnum = 0
        FRnum = 0
        RevFDS = 0
        FDS = 0
        RevFRS = 0
        FRS = 0


        naStr = NV.Properties.MaxScoreLen & "_" & NV.Properties.MaxRepLen & "_" & NV.Properties.MaxSubLen
        NV.RensaTraFilePath = Path.Combine(Path.GetDirectoryName(SFD.FileName), Path.GetFileNameWithoutExtension(SFD.FileName) + "_" & naStr & ".mir")

        If IsNothing(NV.Hairpins) = False Then

            ' Clears every hairpin's grouping and runs SetCompData before any comparison, as in
            ' ReFilterClassify.
            For i = 0 To NV.Hairpins.GetUpperBound(0)

                h1 = NV.Hairpins(i)
                h1.Name = ""
                h1.HPClass = ""
                h1.Parent = Nothing
                h1.Sub_HPs = Nothing
                h1.Repeat_HPs = Nothing
                h1.SetCompData()

            Next

            ' Same grouping pass as in ReFilterClassify: mains named MD or MR by orientation,
            ' same-apex subs with _S, matching repeats with _R.
            For i = 0 To NV.Hairpins.GetUpperBound(0)
                h1 = NV.Hairpins(i)

                If h1.RefScore < NV.Properties.MinRScore Then
                    FiltCnt = FiltCnt + 1
                    GoTo nHP2
                ElseIf h1.Size < NV.Properties.MinHPSize Then
                    FiltCnt = FiltCnt + 1
                    GoTo nHP2
                ElseIf NV.Properties.MaxHPSize <> 0 AndAlso h1.Size > NV.Properties.MaxHPSize Then
                    FiltCnt = FiltCnt + 1
                    GoTo nHP2
                End If

                If h1.Name = "" Then

                    h1.HPClass = "MM"
                    If h1.Orientation = 0 Then
                        FDnum += 1
                        h1.Name = "MD" & FDnum
                    Else
                        FRnum += 1
                        h1.Name = "MR" & FRnum
                    End If
                End If

                a = 0
                b = 0
                For j = i + 1 To NV.Hairpins.GetUpperBound(0)

                    h2 = NV.Hairpins(j)

                    If h1.RefScore < NV.Properties.MinRScore Then
                        Continue For
                    End If

                    If h1.Size < NV.Properties.MinHPSize Then Continue For

                    If NV.Properties.MaxHPSize <> 0 AndAlso h1.Size > NV.Properties.MaxHPSize Then Continue For

                    If h2.Orientation <> h1.Orientation Then Continue For

                    If h2.ApexPosAbs = h1.ApexPosAbs Then

                        If h1.HPClass = "MS" OrElse h1.HPClass = "RS" Then
                            Continue For
                        End If

                        If InStr(h1.SubComp_FoldStr, h2.SubComp_FoldStr) > 0 Then
                            b = b + 1
                            If h1.Orientation = 0 Then
                                RevFDS += 1
                            Else
                                RevFRS += 1
                            End If
                            h2.Name = h1.Name & "_S" & b
                            If h1.HPClass = "MM" Then
                                h2.HPClass = "MS"
                            ElseIf h1.HPClass = "RM" Then
                                h2.HPClass = "RS"
                            End If
                            h2.Parent = h1
                            h1.AddSubHP(h2)
                        End If

                        Continue For

                    Else
                        If h1.HPClass = "MM" AndAlso h2.HPClass = "" Then
                            If h2.RepComp_FoldStr = h1.RepComp_FoldStr AndAlso h2.RepComp_Seq = h1.RepComp_Seq Then
                                a = a + 1
                                h2.HPClass = "RM"
                                h2.Name = h1.Name & "_R" & a
                                If h1.Orientation = 0 Then
                                    FDS += 1
                                Else
                                    FRS += 1
                                End If
                                h1.AddRepHP(h2)
                                h2.AddRepHP(h1)
                            End If

                        End If
                    End If

                Next
nHP2:
            Next

            NV.Write_RensaTraFile(False)

        End If

    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call ReFilterClassify()

    End Sub

    Private Sub FMI_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FMI_Exit.Click
        Me.Close()
    End Sub
End Class
