' A dialog that lets the user pick which columns of a results file hold the oligo name and one or
' two channel values, then runs HairpinArray_AnalyzerClass on that file. The caller fills the
' public fields before showing it, and Load uses them to fill the column lists and preselect
' likely defaults. Every selection change calls TestSettings, which enables Go only when all four
' lists have a selection. Go asks for an output path, copies the settings into the analyzer,
' processes the file and returns OK.
Imports System.Windows.Forms

Public Class Form_ArrayRead
    Public HeaderLine As Integer
    Public HeaderContainsData As Boolean = False
    Public ResultsFile As String
    ''' <summary>
    ''' Runs parallel to ID_Names: the column shown as ID_Names(i) is read from column
    ''' ID_Indices(i), so both arrays must have the same length.
    ''' </summary>
    Public ID_Indices() As Integer
    Public ID_Names() As String
    Public FlagTabs() As Integer
    Private Sub Form_ArrayRead_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IsNothing(ID_Indices) OrElse IsNothing(ID_Names) Then Me.Close()
        If Not ID_Names.Length = ID_Indices.Length Then Me.Close()
        If Not System.IO.File.Exists(ResultsFile) Then Me.Close()

        ComboBox_NameID.Items.Clear()
        ComboBox_Channel1ID.Items.Clear()
        ComboBox_Channel2ID.Items.Clear()

        ComboBox_NameID.Text = ""
        ComboBox_Channel1ID.Text = ""
        ComboBox_Channel2ID.Text = ""

        ComboBox_NameID.Items.AddRange(ID_Names)
        ComboBox_Channel1ID.Items.AddRange(ID_Names)
        ' "None" is item 0 of the Channel2 list, so every column there sits one index later than
        ' in ID_Names, and Button_Go subtracts 1.
        ComboBox_Channel2ID.Items.Add("None")


        If ID_Names.Length > 2 Then
            ComboBox_Channel2ID.Items.AddRange(ID_Names)
            Dim Num As Integer

            ' The quoted form of the header is tried first, then the plain one, so defaults are
            ' found whether or not the file quotes its headers.
            Num = ComboBox_Channel1ID.Items.IndexOf("""F635 Mean""")
            If Num < 0 Then Num = ComboBox_Channel1ID.Items.IndexOf("F635 Mean")
            If Num >= 0 Then ComboBox_Channel1ID.SelectedIndex = Num

            ' Setting this selection raises ComboBox_Channel2ID_SelectedIndexChanged, which may
            ' add the three two-channel modes and select mode 0 before the next lines run.
            Num = ComboBox_Channel2ID.Items.IndexOf("""F532 Mean""")
            If Num < 0 Then Num = ComboBox_Channel2ID.Items.IndexOf("F532 Mean")
            If Num >= 0 Then ComboBox_Channel2ID.SelectedIndex = Num

            Num = ComboBox_NameID.Items.IndexOf("""Name""")
            If Num < 0 Then Num = ComboBox_NameID.Items.IndexOf("Name")
            If Num >= 0 Then ComboBox_NameID.SelectedIndex = Num
            If Not ComboBox_Channel1ID.SelectedIndex < 0 AndAlso Not ComboBox_Channel2ID.SelectedIndex < 0 Then
                ' This runs after the Channel2 handler has filled the mode list, so index 2 exists
                ' when both channels were found.
                ComboBox_Mode.SelectedIndex = 2
            End If
        Else
            ' With fewer than three columns no second channel is offered; selecting "None" makes
            ' the handler remove the two-channel modes, and the single remaining mode is then
            ' locked.
            ComboBox_Channel2ID.SelectedIndex = 0
            ComboBox_Channel2ID.Enabled = False
            ComboBox_Mode.SelectedIndex = 0
            ComboBox_Mode.Enabled = False
        End If
        TestSettings()
    End Sub

    ''' <summary>
    ''' Searches again from one past each hit, so overlapping matches count: "a,b,c" with "," gives
    ''' 2, and "aaa" with "aa" gives 2. An empty Str gives 0.
    ''' </summary>
    Function CountChars(ByVal Str As String, ByVal AChar As String) As Integer
        Dim n As Integer = -1, Num As Integer
        While n < Str.Length - 1 AndAlso Str.IndexOf(AChar, n + 1) >= 0
            n = Str.IndexOf(AChar, n + 1)
            Num += 1
        End While
        Return Num
    End Function

    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' The mode list holds either one entry or four. Entries are added back only when exactly one
    ''' remains, so choosing other columns repeatedly never duplicates them.
    ''' </summary>
    Private Sub ComboBox_Channel2ID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Channel2ID.SelectedIndexChanged
        Dim Test As String = ComboBox_Channel2ID.Text
        If ComboBox_Channel2ID.Text = "None" Then
            ComboBox_Mode.Items.Remove("Channel2")
            ComboBox_Mode.Items.Remove("Ratio Channel1 / Channel2")
            ComboBox_Mode.Items.Remove("Ratio Channel2 / Channel1")
            ComboBox_Mode.SelectedIndex = 0
        Else
            If ComboBox_Mode.Items.Count = 1 Then
                ComboBox_Mode.Items.Add("Channel2")
                ComboBox_Mode.Items.Add("Ratio Channel1 / Channel2")
                ComboBox_Mode.Items.Add("Ratio Channel2 / Channel1")
                ComboBox_Mode.SelectedIndex = 0
            End If
        End If
        TestSettings()
    End Sub


    Public Sub TestSettings()
        If Not ComboBox_Channel2ID.SelectedIndex < 0 AndAlso _
            Not ComboBox_Channel1ID.SelectedIndex < 0 AndAlso _
            Not ComboBox_NameID.SelectedIndex < 0 AndAlso _
            Not ComboBox_Mode.SelectedIndex < 0 Then
            'All are set
            Button_Go.Enabled = True
        Else
            'Something is not valid
            Button_Go.Enabled = False
        End If
    End Sub

    Private Sub ComboBox_NameID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_NameID.SelectedIndexChanged
        TestSettings()
    End Sub

    Private Sub ComboBox_Channel1ID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Channel1ID.SelectedIndexChanged
        TestSettings()
    End Sub

    Private Sub ComboBox_Mode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Mode.SelectedIndexChanged
        TestSettings()
    End Sub

    Private Sub Button_Go_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Go.Click
        Dim Dia As New SaveFileDialog
        ' Default output sits beside the input, e.g. run1.gpr becomes run1_RensaTra.txt.
        Dia.FileName = System.IO.Path.Combine(IO.Path.GetDirectoryName(ResultsFile), IO.Path.GetFileNameWithoutExtension(ResultsFile) & "_RensaTra.txt")
        If Not Dia.ShowDialog = Windows.Forms.DialogResult.OK Then Exit Sub
        Me.Hide()

        Dim SEQ As New HairpinArray_AnalyzerClass
        SEQ.HeaderLine = HeaderLine
        SEQ.HeaderContainsData = HeaderContainsData
        SEQ.ResultsFile = ResultsFile
        ' Name and Channel1 lists match ID_Names index for index, so they map straight into
        ' ID_Indices.
        SEQ.OligoName_Tab = CInt(ID_Indices(ComboBox_NameID.SelectedIndex))
        SEQ.Channel1_Tab = CInt(ID_Indices(ComboBox_Channel1ID.SelectedIndex))
        If ComboBox_Channel2ID.SelectedIndex > 0 Then
            ' Example: with names {"Name","F635 Mean","F532 Mean"}, Channel2 item 3 is "F532
            ' Mean", which maps to ID_Indices(2).
            SEQ.Channel2_Tab = CInt(ID_Indices(ComboBox_Channel2ID.SelectedIndex - 1))
        Else
            SEQ.Channel2_Tab = -1
        End If
        ' The mode's list position is cast directly to ScoreType, so the item order must match the
        ' enum order.
        SEQ.ScoreMode = CType(ComboBox_Mode.SelectedIndex, HairpinArray_AnalyzerClass.ScoreType)

        If RadioButton_Mean.Checked Then
            SEQ.Averaging = HairpinArray_AnalyzerClass.AverageType.Mean
        Else
            SEQ.Averaging = HairpinArray_AnalyzerClass.AverageType.Median
        End If
        SEQ.UseScrambled = CheckBox_Scrambled.Checked
        SEQ.UseMismatched = CheckBox_Mismatch.Checked
        SEQ.UseFlanking = CheckBox_Flanking.Checked
        SEQ.Flag_Tabs = FlagTabs
        SEQ.Process(Dia.FileName, True)
        If MsgBox("Open File?", MsgBoxStyle.YesNo, "Analysis Done") = MsgBoxResult.Yes Then
            Try
                ' Opens the output with its associated program, and any exception is swallowed.
                Process.Start(Dia.FileName)
            Catch ex As Exception

            End Try
        End If
        ' Setting DialogResult closes the modal dialog and reports OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
