''' <summary>
''' Holds one analysis job as a fixed set of labelled Category fields, each storing a value that is
''' coerced to a number unless it is a path. The constructor sets the labels, clears every value and
''' then seeds the defaults. VMF builds a RensaTraFile on first read by combining these fields with
''' the parent analyzer's general settings, and ResetRensaTraFile discards it so that the next read
''' rebuilds it. AnalyzeWindows sends a range of that file's window sequences through the parent's
''' shared RNAFold instance and turns each window's first fold result into hairpins. Copy and
''' GetSettingsBlock both depend on the fixed order that Categories() returns.
''' </summary>
Public Class Job
    Public Status As New Category
    Public InpFilePath As New Category
    Public OutFilePath As New Category
    Public Config As New Category
    Public Orient As New Category
    Public WinSize As New Category
    Public StepSize As New Category
    Public MinHPSize As New Category
    Public MaxHPSize As New Category
    Public MinRScore As New Category
    ''' <summary>
    ''' Set only in the constructor; GeneralSettings, BatchProgress, RNAFoldApp, Index and VMF
    ''' construction all read through it.
    ''' </summary>
    Public MyAnalyzer As RensaTraAnalyzer
    Public Progress As New RensaTraAnalyzer.RensaTraProgress
    Function GeneralSettings() As RensaTraAnalyzer.RensaTraSettings
        Return MyAnalyzer.Settings
    End Function
    Function BatchProgress() As RensaTraAnalyzer.RensaTraProgress
        Return MyAnalyzer.Progress
    End Function
    Function RNAFoldApp() As RNAFold
        Return MyAnalyzer.RNAFoldApp
    End Function
    Function Index() As Integer
        Return MyAnalyzer.Jobs.IndexOf(Me)
    End Function
    Sub New(ByVal Parent As RensaTraAnalyzer)
        MyAnalyzer = Parent
        Status.Text = "Status"
        InpFilePath.Text = "Input Path"
        OutFilePath.Text = "Output Path"
        Config.Text = "Conformation"
        Orient.Text = "Orientation"
        WinSize.Text = "Window Size"
        StepSize.Text = "Step Size"
        MinHPSize.Text = "Min. HP Size"
        MaxHPSize.Text = "Max. HP Size"
        MinRScore.Text = "Min. HP Score"
        ' ResetAll assigns "" to every field, and for numeric fields Val("") gives 0, so Status
        ' starts as "New" and MaxHPSize and MinRScore start as "Any"; the defaults below then
        ' overwrite the rest.
        ResetAll()
        Config.Value = 0
        ' 2 is displayed as "Both" by Category.ToString.
        Orient.Value = 2
        WinSize.Value = 500
        StepSize.Value = 10
        MinHPSize.Value = 50
    End Sub
    ''' <summary>
    ''' Values are copied by position, which works because Categories() always lists the same fields
    ''' in the same order; VMF, SeqFilePath, Output, WindowCount and SeqSize are not carried over.
    ''' </summary>
    Function Copy() As Job
        Dim Out As New Job(MyAnalyzer)
        For x As Integer = 0 To UBound(Categories())
            Out.Categories()(x).Value = Categories()(x).Value
        Next
        Return Out
    End Function
    Sub ResetAll()
        For Each ctgor In Categories()
            ctgor.Value = ""
        Next
    End Sub
    ''' <summary>
    ''' Builds a new array on each call, but it holds the job's existing field objects, so assigning
    ''' through it changes the job.
    ''' </summary>
    Function Categories() As Category()
        Return {Status, InpFilePath, OutFilePath, Config, Orient, WinSize, StepSize, MinHPSize, MaxHPSize, MinRScore}
    End Function
    Class Category
        Public Text As String
        ''' <summary>
        ''' The kind of field is decided by its label text, so renaming either path label would make
        ''' that path be parsed as a number.
        ''' </summary>
        Public Function isNumeric() As Boolean
            If Text = "Input Path" OrElse Text = "Output Path" Then
                Return False
            Else
                Return True
            End If
        End Function
        Private Value_Val
        Property Value()
            Get
                Return Value_Val
            End Get
            Set(value)
                ' Val keeps only the leading numeric part, so "500bp" stores 500 and "abc" or ""
                ' store 0.
                If isNumeric() Then
                    Value_Val = Val(value)
                Else
                    Value_Val = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Builds display text from the label, not the field. For Min./Max. fields, 0 means no
        ''' limit, so MaxHPSize 0 shows "Any" while 40 shows "40".
        ''' </summary>
        Public Overrides Function ToString() As String
            If Text = "Output Format" Then
                If Value = 0 Then Return "rensaTra File" Else Return "Text File"
            ElseIf Text = "Status" Then
                If Value = 0 Then Return "New"
                If Value = 1 Then Return "Done"
                If Value = 2 Then Return "Error"
                If Value = 3 Then Return "Aborted"
            ElseIf Text = "Orientation" Then
                If Value = 0 Then Return "Direct"
                If Value = 1 Then Return "Reverse"
                Return "Both"
            ElseIf Text = "Conformation" Then
                If Value = 0 Then Return "Linear"
                Return "Circular"
            ElseIf Text = "Method" Then
                If Value = 1 Then Return "Tripl.Class."
                Return "rensaTra"
            ElseIf Text.StartsWith("Min.") OrElse Text.StartsWith("Max.") Then
                If Value = 0 Then Return "Any"
                Return CStr(Value)
            Else
                Return Value
            End If
        End Function
    End Class
    Private VMF_Val As RensaTraFile
    Public WindowCount As Integer
    Public SeqSize As Integer
    Property VMF() As RensaTraFile
        Get
            ' The file is built lazily from the current settings on first read. ResetRensaTraFile
            ' forces a rebuild after the settings change.
            If IsNothing(VMF_Val) Then GetRensaTraFile()
            Return VMF_Val
        End Get
        Set(ByVal value As RensaTraFile)
            VMF_Val = value
        End Set
    End Property
    ''' <summary>
    ''' Copies the paths, the bare file names, this job's parameters and the analyzer-wide folding
    ''' limits; Sequence stays unset when SeqFilePath does not name an existing file.
    ''' </summary>
    Private Sub GetRensaTraFile()
        VMF_Val = New RensaTraFile
        VMF_Val.RensaTraFilePath = OutFilePath.Value
        VMF_Val.Name = System.IO.Path.GetFileName(OutFilePath.Value)
        VMF_Val.SourceFilePath = InpFilePath.Value
        VMF_Val.SourceFileName = System.IO.Path.GetFileName(InpFilePath.Value)

        VMF_Val.Properties.Orientation = Orient.Value
        VMF_Val.Properties.Configuration = Config.Value
        VMF_Val.Properties.WindowSize = WinSize.Value
        VMF_Val.Properties.StepSize = StepSize.Value
        VMF_Val.Properties.MinHPSize = MinHPSize.Value
        VMF_Val.Properties.MaxHPSize = MaxHPSize.Value
        VMF_Val.Properties.MinRScore = MinRScore.Value
        VMF_Val.Properties.noLP = GeneralSettings.noLP
        VMF_Val.Properties.MaxScoreLen = GeneralSettings.MaxScoreLen
        VMF_Val.Properties.MaxSubLen = GeneralSettings.MaxSubLen
        VMF_Val.Properties.MaxRepLen = GeneralSettings.MaxRepLen

        If System.IO.File.Exists(SeqFilePath) Then
            SR1 = New System.IO.StreamReader(SeqFilePath)
            VMF_Val.Properties.Sequence = SR1.ReadToEnd
            SR1.Close()
        End If
    End Sub
    ''' <summary>
    ''' Call after editing any category so that the next VMF read picks up the new values.
    ''' </summary>
    Sub ResetRensaTraFile()
        VMF_Val = Nothing
    End Sub
    Public SeqFilePath As String
    Public Output As RensaTraFile

    Public CurrTask As String
    ''' <summary>
    ''' 0 is treated as no limit, so 0 returns "Any" and 25 returns "25".
    ''' </summary>
    Function ToText(ByVal DatObj As Integer) As String
        If DatObj = 0 Then
            Return "Any"
        Else
            Return DatObj.ToString
        End If
    End Function
    ''' <summary>
    ''' Each line is Leader, a label, a tab and the display text. Status is skipped, and the two
    ''' paths appear once as bare file names and again in the loop in full.
    ''' </summary>
    Function GetSettingsBlock(Optional ByVal Leader As String = "", Optional ByVal TCSetting As Boolean = False)
        Dim temp As String = Leader & "Input File:" & vbTab & System.IO.Path.GetFileName(InpFilePath.ToString) & vbNewLine
        temp &= Leader & "Output File:" & vbTab & System.IO.Path.GetFileName(OutFilePath.ToString) & vbNewLine
        For Each ctgr As Category In Categories()
            If ctgr.Text = "Status" Then Continue For
            temp &= Leader & ctgr.Text & ":" & vbTab & ctgr.ToString & vbNewLine
        Next
        temp &= Leader & "Sequence Size:" & vbTab & SeqSize & " Nucleotides" & vbNewLine
        Return temp
    End Function
    ''' <summary>
    ''' StartWindow and EndWindow are inclusive and 1-based. For example, 3 to 5 queues
    ''' VMF.Windows(2) through (4), and the returned array has three slots, each left Nothing when
    ''' its window produced no fold.
    ''' </summary>
    Public Function AnalyzeWindows(ByVal StartWindow As Integer, ByVal EndWindow As Integer, ByVal WindOrient As Byte)
        Dim TempWindow As RensaTraFile.Window
        ' The RNAFold instance belongs to the parent analyzer, so it is cleared first so that only
        ' this range is folded; all sequences are queued before a single Analyze call.
        RNAFoldApp.Entries.Clear()
        For i As Integer = StartWindow To EndWindow
            RNAFoldApp.Entries.Add(VMF.Windows(i - 1).GetSequence(WindOrient), "")
        Next
        RNAFoldApp.Analyze()
        If RNAFoldApp.Entries.AnalysisOK Then
            Dim Ret(EndWindow - StartWindow) As Object
            For j As Integer = 0 To RNAFoldApp.Entries.Count - 1
                ' Entries keep the order they were added in, so entry j belongs to 1-based window
                ' StartWindow + j.
                TempWindow = VMF.Windows(StartWindow + j - 1)
                If RNAFoldApp.Entries(j).FoldResults.Count > 0 Then
                    ' Only the first fold result of each entry is turned into hairpins.
                    Ret(j) = TempWindow.GetHairpins(WindOrient, RNAFoldApp.Entries(j).FoldResults(0).FoldString, True)
                End If
            Next
            Return Ret
        Else
            Throw New Exception("RNAFold Error")
        End If
    End Function
End Class
