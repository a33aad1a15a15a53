''' <summary>
''' Shared set-up for the tests: the folders that the build makes beside the exe, and the closing of
''' the message boxes and dialogs that the programs open while a test drives them.
''' </summary>
Public Module TestHelpers

    Public ReadOnly ExeDir As String = Path.GetDirectoryName(Application.ExecutablePath)

    ''' <summary>A fresh folder under the system's temp folder for one test's files.</summary>
    Public Function NewTempDir() As String
        Dim D = Path.Combine(Path.GetTempPath(), "rt_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(D)
        Return D
    End Function

    ''' <summary>
    ''' Runs Act while a timer answers every modal window that opens on top of the open forms with
    ''' Answer (DialogResult.OK by default). Returns the texts those windows showed.
    ''' </summary>
    Public Function AnswerDialogs(Act As Action, Optional Answer As Func(Of Form, DialogResult) = Nothing) As List(Of String)
        Dim Seen As New List(Of String)
        Dim Known As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
                                   If Known.Contains(F) OrElse Not F.Visible OrElse Not F.Modal Then Continue For
                                   ' Mono's message box draws its text itself and keeps it in a private field.
                                   Dim Msg = F.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                   Seen.Add(F.Text & ": " & If(Msg Is Nothing, String.Join(" ", F.Controls.Cast(Of Control).Select(Function(C) C.Text)), Msg.GetValue(F)))
                                   F.DialogResult = If(Answer Is Nothing, DialogResult.OK, Answer(F))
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

End Module
