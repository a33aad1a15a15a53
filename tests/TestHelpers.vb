''' <summary>
''' Shared set-up for the tests: starting the programs as their own start does, their input files,
''' and the closing of the message boxes and dialogs that they open while a test drives them.
''' </summary>
Public Module TestHelpers

    Public ReadOnly ExeDir As String = Path.GetDirectoryName(Application.ExecutablePath)

    ''' <summary>A fresh folder under the system's temp folder for one test's files.</summary>
    Public Function NewTempDir() As String
        Dim D = Path.Combine(Path.GetTempPath(), "rt_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(D)
        Return D
    End Function

    ''' <summary>A copy of a file from tests/data in a fresh folder.</summary>
    Public Function DataFile(Name As String) As String
        Dim Target = Path.Combine(NewTempDir(), Name)
        File.Copy(Path.Combine(ExeDir, "data", Name), Target)
        Return Target
    End Function

    ''' <summary>
    ''' Runs Act while a timer answers every modal window that opens on top of the open forms with
    ''' Answer (DialogResult.OK by default), each once. Returns the texts those windows showed.
    ''' </summary>
    Public Function AnswerDialogs(Act As Action, Optional Answer As Func(Of Form, DialogResult) = Nothing) As List(Of String)
        Dim Seen As New List(Of String)
        Dim Known As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
                                   If Known.Contains(F) OrElse Not F.Visible OrElse Not F.Modal Then Continue For
                                   Known.Add(F)
                                   ' Mono's message box draws its text itself and keeps it in a private field.
                                   Dim Msg = F.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                   Seen.Add(F.Text & ": " & If(Msg Is Nothing, String.Join(" ", F.Controls.Cast(Of Control).Select(Function(C) C.Text)), Msg.GetValue(F)))
                                   Dim Result = If(Answer Is Nothing, DialogResult.OK, Answer(F))
                                   If Result <> DialogResult.None Then F.DialogResult = Result
                               Next
                           End Sub
        T.Start()
        Try
            Act()
        Finally
            T.Stop()
            T.Dispose()
        End Try
        Return Seen
    End Function

    ''' <summary>
    ''' Starts RensaTra Analyzer as its MyApplication does: OnCreateMainForm makes Form1, and showing
    ''' it runs Form1_Load. The job list file goes to a fresh folder.
    ''' </summary>
    Public Function StartAnalyzer() As RensaTra_Analyzer.Form1
        Directory.CreateDirectory(Path.Combine(ExeDir, "ProgFiles", "SeqFiles"))
        Dim App As New RensaTra_Analyzer.My.MyApplication
        App.GetType.GetMethod("OnCreateMainForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(App, Nothing)
        Dim F = RensaTra_Analyzer.My.MyProject.Forms.Form1
        F.LastListFile = Path.Combine(NewTempDir(), "Joblist.txt")
        F.Show()
        Return F
    End Function

    ''' <summary>Queues one job per input as Add File does; Change stands for Job Options.</summary>
    Public Sub QueueJobs(F As RensaTra_Analyzer.Form1, Inputs As String(), Optional Change As Action(Of Job) = Nothing)
        VMA.Jobs.Clear()
        For Each Inp In Inputs
            Dim J = DefaultJob.Copy
            J.MyAnalyzer = VMA
            J.InpFilePath.Value = Inp
            J.OutFilePath.Value = Path.ChangeExtension(Inp, ".mir")
            If Change IsNot Nothing Then Change(J)
            VMA.Jobs.Add(J)
        Next
        F.Reset_JobListView()
    End Sub

    ''' <summary>Runs Form1's Go on the calling thread, answering its message boxes with Answer.</summary>
    Public Function RunGo(F As RensaTra_Analyzer.Form1, Optional Answer As Func(Of Form, DialogResult) = Nothing) As List(Of String)
        Dim Go = GetType(RensaTra_Analyzer.Form1).GetMethod("Go", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return AnswerDialogs(Sub() Go.Invoke(F, Nothing), Answer)
    End Function

    ''' <summary>Reads a .mir with part 001's own reader.</summary>
    Public Function ReadMir(MirPath As String) As RensaTraFile
        Dim R As New RensaTraFile
        R.RensaTraFilePath = MirPath
        R.Read_RensaTraFile()
        Return R
    End Function

    ''' <summary>
    ''' Answers a file dialog as a user does, typing FilePath (Nothing keeps the offered name)
    ''' and clicking Open or Save. Other dialogs get OK.
    ''' </summary>
    Public Function TypeFileName(FilePath As String) As Func(Of Form, DialogResult)
        Return Function(F)
                   Dim All = AllControls(F)
                   Dim Box = All.OfType(Of ComboBox).FirstOrDefault(Function(C) C.GetType Is GetType(ComboBox) AndAlso C.DropDownStyle = ComboBoxStyle.DropDown)
                   If Box Is Nothing Then Return DialogResult.OK
                   If FilePath IsNot Nothing Then Box.Text = FilePath
                   All.OfType(Of Button).First(Function(B) B.Text = "Open" OrElse B.Text = "Save").PerformClick()
                   Return DialogResult.None
               End Function
    End Function

    Public Function AllControls(C As Control) As List(Of Control)
        Dim L As New List(Of Control)
        For Each Child As Control In C.Controls
            L.Add(Child)
            L.AddRange(AllControls(Child))
        Next
        Return L
    End Function

    ''' <summary>Starts VallaLor as its Sub Main does, with its default Form1.</summary>
    Public Function StartVallaLor() As VallaLor.Form1
        File.Delete(Path.Combine(ExeDir, "ProgFiles", "FltSett.txt"))
        Dim F = VallaLor.My.MyProject.Forms.Form1
        F.Show()
        Return F
    End Function

    ''' <summary>Opens a copy of a .mir from tests/data through File › Open; returns the messages shown.</summary>
    Public Function OpenMir(F As VallaLor.Form1, Optional MirPath As String = Nothing) As List(Of String)
        Return AnswerDialogs(Sub() F.OpenFile(), TypeFileName(If(MirPath, DataFile("b.mir")))).Where(Function(M) Not M.StartsWith("Open:")).ToList
    End Function

    ''' <summary>Answers an input box by typing Text and clicking OK; message boxes get OK.</summary>
    Public Function TypeInto(Text As String) As Func(Of Form, DialogResult)
        Return Function(F)
                   Dim All = AllControls(F)
                   Dim Box = All.OfType(Of TextBox).FirstOrDefault
                   If Box IsNot Nothing Then Box.Text = Text
                   Dim OK = All.OfType(Of Button).FirstOrDefault(Function(B) B.Text = "OK")
                   If OK Is Nothing Then Return DialogResult.OK
                   OK.PerformClick()
                   Return DialogResult.None
               End Function
    End Function

End Module
