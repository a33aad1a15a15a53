''' <summary>
''' Holds one hairpin-scan result: the scan settings in Properties, the source sequence, and a flat
''' Hairpins array whose members link to parents, repeats and sub hairpins. Read_RensaTraFile builds
''' an instance from a tab-separated file in a fixed order: settings first, then hairpin rows, then
''' the sequence, and only then the numeric links between rows. Write_RensaTraFile writes that same
''' layout back, and Write_RensaTraTextFile writes a report. Properties is shared by reference with
''' each Window and with each hairpin added through AddHairpin, so positions are wrapped or cropped
''' against one sequence and one Conformation (0 linear, 1 circular). FilterHairpins selects and
''' ranks hairpins through the HairpinFilter held in both Filters and Properties.Filters.
''' </summary>
Public Class RensaTraFile
    Inherits HairpinFile

    Public RNASeq As Boolean
    Public ProgVersion As String
    Public ScorAlgVersion As Single
    ''' <summary>
    ''' Written and read as the "&gt;Source:" setting.
    ''' </summary>
    Public SourceFileName As String
    Public SourceFilePath As String
    Public RensaTraFilePath As String
    ''' <summary>
    ''' Filled on the first read of Windows by SetWindows; Nothing means either that the array is
    ''' not built yet or that the sequence allows no window.
    ''' </summary>
    Private Windows_Val() As Window
    ''' <summary>
    ''' Shared by reference with each Window and each hairpin added through AddHairpin. They read
    ''' StepSize, WindowSize, Conformation and the sequence from it.
    ''' </summary>
    Public Properties As RensaTraFileProperties
    Public SourceFile As GenBankFile
    ''' <summary>
    ''' Result of FilterHairpins: the hairpins that pass Filters, kept in Hairpins order. Nothing
    ''' when none pass.
    ''' </summary>
    Public FiltHairpins() As Hairpin
    ''' <summary>
    ''' The constructor puts this same object into Properties.Filters; assigning a new filter here
    ''' leaves Properties.Filters on the old one.
    ''' </summary>
    Public Filters As HairpinFilter
    Public SelectedHairpin As Hairpin

    Public Property Windows As Window()
        Get
            ' Built lazily from the current StepSize, Conformation and sequence length. Later
            ' changes to these do not rebuild the array unless it is set to Nothing first.
            If IsNothing(Windows_Val) Then SetWindows()
            Return Windows_Val
        End Get
        Set(value As Window())
            Windows_Val = value
        End Set
    End Property

    Public Sub New()
        Filters = New HairpinFilter
        Properties = New RensaTraFileProperties
        ' Hairpins reach the size limits through OwnerProperties.Filters, so this must be the same
        ' object the file filters with.
        Properties.Filters = Filters
    End Sub

    Public Function RensaTraFileName()
        Return IO.Path.GetFileName(RensaTraFilePath)
    End Function

    Function WindowsCount()
        ' Reading Windows may build the array first. There must be at least one window, since
        ' UBound of Nothing fails.
        Return UBound(Windows) + 1
    End Function

    Public Sub FilterHairpins(Optional SetRanks As Boolean = False)

        Dim i As Integer
        Dim ScorArr() As Object
        Dim IndexArr() As Object
        Dim j As Integer

        Dim Hairpin As Hairpin
        ' Nothing on an Integer is 0, so the count starts from zero.
        Dim NewCount As Integer = Nothing

        ' Cleared first, so a run with no matches leaves Nothing, which FiltHairpinCount reports
        ' as 0.
        FiltHairpins = Nothing
        If IsNothing(Hairpins) Then Exit Sub

        For Each Hairpin In Hairpins

            If Filters.FilterHP(Hairpin) Then

                NewCount = NewCount + 1
                ' Grown by one per match, which keeps the order of Hairpins.
                ReDim Preserve FiltHairpins(NewCount - 1)
                FiltHairpins(NewCount - 1) = Hairpin

            End If

        Next

        If IsNothing(FiltHairpins) Then Exit Sub

        'Set Ranks
        If SetRanks Then

            ' Ranks by RefScore, highest first: scores are sorted together with their indices,
            ' then the index order is reversed. Example: scores 5, 9, 7 sort to 5, 7, 9 with
            ' indices 0, 2, 1. Reversed, that is 1, 2, 0, so hairpin 1 gets rank 1, hairpin 2 rank
            ' 2 and hairpin 0 rank 3. Array.Sort is not stable, so equal scores get distinct ranks
            ' in no set order.
            ReDim ScorArr(UBound(FiltHairpins))
            ReDim IndexArr(UBound(FiltHairpins))
            For i = 0 To UBound(FiltHairpins) Step 1
                IndexArr(i) = i
                ScorArr(i) = FiltHairpins(i).RefScore
            Next

            Array.Sort(ScorArr, IndexArr)
            Array.Reverse(IndexArr)

            For i = 0 To UBound(IndexArr) Step 1
                ' IndexArr holds boxed integers, used here as indices back into FiltHairpins.
                FiltHairpins(IndexArr(i)).Rank = i + 1
            Next

        Else

            ' Without ranking, every filtered hairpin gets rank 0, which clears ranks left by an
            ' earlier ranked run.
            For i = 0 To UBound(FiltHairpins)
                FiltHairpins(i).Rank = 0
            Next

        End If

    End Sub

    Public Function FiltHairpinCount() As Integer
        If IsNothing(FiltHairpins) Then Return 0
        Return UBound(FiltHairpins) + 1
    End Function

    ''' <summary>
    ''' Returns hairpins from either the full list or the filtered list. For Both, the source array
    ''' itself is returned. For Direct or Reverse, only class "MM" hairpins of that orientation are
    ''' kept, and each is replaced by whichever of itself and its sub hairpins has the highest
    ''' RefScore. The result is Nothing when none qualify or when the source list is Nothing.
    ''' </summary>
    Public Function GetHPs(Optional Orient As En.Orientation = En.Orientation.Both, Optional FilteredOnly As Boolean = False) As Hairpin()

        Dim i As Integer
        Dim j As Integer
        Dim SubHP As Hairpin

        'Get reference
        Dim RefHPs() As Hairpin
        Dim SelectedHP As Hairpin
        If FilteredOnly Then
            RefHPs = FiltHairpins
        Else
            RefHPs = Hairpins
        End If

        'No Orientation filter?
        If Orient = En.Orientation.Both Then Return RefHPs

        Dim HPArr() As Hairpin
        Dim ArrCnt As Integer = Nothing
        If Not IsNothing(RefHPs) Then

            For Each RefHP As Hairpin In RefHPs

                'Reference HP?
                If RefHP.Orientation = Orient Then
                    ' Only main hairpins of class "MM" start an entry; sub and repeat hairpins
                    ' appear only through their main one.
                    If RefHP.HPClass <> "MM" Then GoTo NextRefHP

                    'Get best Absolute for subHP
                    ArrCnt = ArrCnt + 1
                    SelectedHP = RefHP
                    If Not IsNothing(RefHP.Sub_HPs) Then
                        For Each SubHP In RefHP.Sub_HPs
                            ' The test is strictly greater, so on a tie the main hairpin stays.
                            ' Example: a main hairpin at 6.2 with two subs at 7.0 picks the first
                            ' of those subs.
                            If SubHP.RefScore > SelectedHP.RefScore Then SelectedHP = SubHP
                        Next
                    End If

                    ReDim Preserve HPArr(ArrCnt - 1)
                    HPArr(ArrCnt - 1) = SelectedHP

                End If

NextRefHP:
            Next RefHP

            Return HPArr

        End If


    End Function

    ''' <summary>
    ''' Orders Hairpins in place by orientation, then by StartPos_Abs within each orientation block.
    ''' The apex grouping in Write_RensaTraTextFile expects this order.
    ''' </summary>
    Function SortHairpins(Optional ByVal SortCat As En.Hairpin.Properties = En.Hairpin.Properties.Orientation)

        If IsNothing(Hairpins) Then Exit Function

        ' Keys are boxed so that Array.Sort(keys, items) reorders Hairpins in step with them.
        Dim HPArr(UBound(Hairpins)) As Object
        Dim HP As Hairpin
        Dim i As Integer

        For i = 0 To UBound(Hairpins) Step 1

            HP = Hairpins(i)
            HPArr(i) = HP.Orientation

        Next

        'Sort main array on orientation
        Array.Sort(HPArr, Hairpins)

        'Sort on start position per orientation
        HP = Hairpins(0)
        Dim CurOrient As Byte = HP.Orientation
        ' After the orientation sort, OrientChange ends as the index where the last orientation
        ' block starts, or 0 if all hairpins share one orientation. Example: orientations 0, 0, 0,
        ' 1, 1 give 3, so indices 0 to 2 and 3 to 4 are sorted by start separately.
        Dim OrientChange As Integer
        For i = 0 To UBound(Hairpins) Step 1

            HP = Hairpins(i)
            If HP.Orientation <> CurOrient Then

                OrientChange = i
                CurOrient = HP.Orientation

            End If

            ' The key array is reused: it now holds start positions in the new order.
            HPArr(i) = HP.StartPos_Abs

        Next

        ' With one orientation, the first sort covers zero items and the second covers the whole
        ' array. Only two blocks are handled, matching orientations 0 and 1.
        Array.Sort(HPArr, Hairpins, 0, OrientChange)
        Array.Sort(HPArr, Hairpins, OrientChange, UBound(Hairpins) - OrientChange + 1)

    End Function

    ''' <summary>
    ''' Counts windows from the sequence length and StepSize; window n starts at (n-1)*StepSize+1.
    ''' For a linear sequence, counting stops once a start exceeds the length minus 50; for a
    ''' circular one, once a start exceeds the length. Example: length 200 and step 20 give 8
    ''' windows when linear (start 141 is the last at or below 150) and 10 when circular (start 181
    ''' is the last). StepSize must be positive for the loop to end.
    ''' </summary>
    Function SetWindows()

        Dim SeqLen As Integer = SequenceSize()
        Dim WindowCnt As Integer

        Do

            WindowCnt = WindowCnt + 1
            If Properties.Conformation = 0 Then
                If (WindowCnt - 1) * Properties.StepSize + 1 > SeqLen - 50 Then Exit Do 'if startpos higher then Len - 50, no more windows
            ElseIf Properties.Conformation = 1 Then
                If (WindowCnt - 1) * Properties.StepSize + 1 > SeqLen Then Exit Do
            End If

            If WindowCnt = 1 Then
                ' The first window replaces any earlier array, so a rebuild starts fresh. A linear
                ' sequence of 50 bases or fewer gets no window, and Windows_Val stays as it was.
                ReDim Windows_Val(0)
            Else
                ReDim Preserve Windows_Val(WindowCnt - 1)
            End If

            Windows_Val(WindowCnt - 1) = New Window

            ' Numbers are 1-based. Window.StartPos and EndPos derive the positions from Number and
            ' the shared properties, so no position is stored.
            Windows_Val(WindowCnt - 1).Number = WindowCnt
            Windows_Val(WindowCnt - 1).OwnerProperties = Properties

        Loop

    End Function

    ''' <summary>
    ''' Appends one hairpin and returns it. A given hairpin is stored as that same object, and its
    ''' StatSettings and OwnerProperties are overwritten with this file's. It is held in a
    ''' RensaTraFile.Hairpin variable, so a passed HairpinFile.Hairpin must really be of that
    ''' derived type.
    ''' </summary>
    Public Overrides Function AddHairpin(Optional SetHP As HairpinFile.Hairpin = Nothing)

        If IsNothing(Hairpins) Then
            ReDim Hairpins(0)
        Else
            ReDim Preserve Hairpins(UBound(Hairpins) + 1)
        End If

        Dim NewHairpin As New Hairpin

        If Not IsNothing(SetHP) Then NewHairpin = SetHP
        NewHairpin.StatSettings = StatSettings
        NewHairpin.OwnerProperties = Properties
        Hairpins(UBound(Hairpins)) = NewHairpin

        Return Hairpins(UBound(Hairpins))

    End Function

    ''' <summary>
    ''' Each call goes through Properties to SourceFile, so SourceFile must be set.
    ''' </summary>
    Function Sequence() As String
        Return Properties.Sequence

    End Function

    ''' <summary>
    ''' Returns Length bases starting at 1-based StartPos. Circular sequences wrap at both ends;
    ''' linear ones are cropped to the sequence, giving "" when nothing is left. Orientation 1
    ''' returns the reverse complement of the assembled text, and any exception gives "".
    ''' </summary>
    Function SubSequence(ByVal StartPos As Integer, ByVal Length As Integer, Optional ByVal Orientation As Byte = 0) As String

        Dim Sub_String As String
        Dim SeqLen As Integer

        Try

            SeqLen = SequenceSize()

            'Correct Startpos
            If StartPos <= 0 Then

                'if Linear, False StartPos
                If Properties.Conformation <> 0 Then
                    ' Example: on length 100, StartPos -5 becomes 95.
                    Do Until StartPos > 0
                        StartPos = StartPos + SeqLen
                    Loop
                Else

                    'If Completely Out of bounds
                    If Length + StartPos - 1 <= 0 Then
                        Return ""
                    Else
                        Length = Length + StartPos - 1
                        StartPos = 1
                    End If
                End If

            End If

            'Correct Endpos

            'if Linear, False StartPos
            If StartPos > SeqLen Then

                If Properties.Conformation <> 0 Then
                    ' Example: on length 100, StartPos 230 becomes 30.
                    Do While StartPos > SeqLen
                        StartPos = StartPos - SeqLen
                    Loop
                Else
                    Return ""
                End If

            End If

            'Apply Start/End Pos
            If StartPos > 0 AndAlso StartPos <= SeqLen Then

                Dim LoopCnt As Integer
                Dim SubStr_Val As String = ""

                ' Each pass takes as much as fits before the end. On a circular sequence the
                ' remainder continues from position 1: length 100, StartPos 95 and Length 10 give
                ' 95 to 100, then 1 to 4. A Length above the sequence length repeats the sequence.
                ' On a linear sequence the loop stops at the end, which crops the result.
                Do
                    If StartPos + Length - 1 <= SeqLen Then

                        SubStr_Val = SubStr_Val & Sequence.Substring(StartPos - 1, Length)
                        Exit Do

                    Else

                        SubStr_Val = SubStr_Val & Sequence.Substring(StartPos - 1, SeqLen - StartPos + 1)
                        If Properties.Conformation = 0 Then Exit Do

                        Length = Length - (SeqLen - StartPos + 1)
                        StartPos = 1

                    End If

                Loop

                ' The reverse complement is applied after wrapping, so the joined text is reversed
                ' as a whole.
                If Orientation = 1 Then SubStr_Val = Mod_NucOps.RevCompSeq(SubStr_Val)
                Return SubStr_Val

            Else
                Return Nothing

            End If

        Catch Ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Len gives 0 for a Nothing string, but getting there still needs Properties.SourceFile.
    ''' </summary>
    Public Function SequenceSize() As Integer
        Return Len(Properties.Sequence)
    End Function

    ''' <summary>
    ''' A limit of 0 means no limit and is written as "Any". Val("Any") reads back as 0, so the
    ''' value survives a write and read.
    ''' </summary>
    Function SettValToStr(ByVal SettVal As Double) As String

        If SettVal = 0 Then
            SettValToStr = "Any"
        Else
            SettValToStr = SettVal.ToString
        End If

    End Function

    ''' <summary>
    ''' Any value other than 1 is shown as Linear.
    ''' </summary>
    Function ConformToStr(ByVal ConfVal As Integer) As String

        If ConfVal = 1 Then
            ConformToStr = "Circular"
        Else
            ConformToStr = "Linear"
        End If

    End Function

    ''' <summary>
    ''' Values outside 0 to 2 return Nothing, which is written as empty text.
    ''' </summary>
    Function OrientToStr(ByVal OrientVal As Integer) As String

        If OrientVal = 0 Then
            OrientToStr = "Direct"
        ElseIf OrientVal = 1 Then
            OrientToStr = "Reverse"
        ElseIf OrientVal = 2 Then
            OrientToStr = "Both"
        End If

    End Function

    ''' <summary>
    ''' Only 0 and 1 map to letters; Read_RensaTraFile reads any text other than "D" as reverse.
    ''' </summary>
    Function HPOrientToStr(ByVal OrientVal As Integer) As String

        If OrientVal = 0 Then
            HPOrientToStr = "D"
        ElseIf OrientVal = 1 Then
            HPOrientToStr = "R"
        End If

    End Function

    ''' <summary>
    ''' Builds a file object from the tab-separated layout that Write_RensaTraFile produces. Returns
    ''' Nothing when the file is missing, when the first field of line one is not "&gt;Program
    ''' Version:", or when the file ends before "&gt;Hairpins:". Parent, repeat and sub links are
    ''' first stored as text and resolved only after every row is added, since a row may name a
    ''' later one.
    ''' </summary>
    Shared Function Read_RensaTraFile(RensaTraFilePath As String) As RensaTraFile

        ' Switches the whole application to en-US so Val and number formatting agree on "." as the
        ' decimal separator. The change stays in effect after this call.
        If System.Windows.Forms.Application.CurrentCulture.Name <> "en-US" Then System.Windows.Forms.Application.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        If IO.File.Exists(RensaTraFilePath) = False Then Return Nothing

        Dim CountX As Integer = Nothing
        Dim SplitArr() As String
        Dim Hairpin As Hairpin
        Dim HPArr As Object
        Dim LineText As String
        Dim Setting As String, Value As String
        Dim HPInfo As Object
        Dim HPCnt As Object
        Dim Str_Windows() As Integer
        Dim SubStr As String
        Dim SubArr() As Object
        Dim RepStr As String
        Dim RepArr() As Object
        Dim TmpFile As String
        Dim TmpWriter As IO.StreamWriter
        Dim RensaTraFile As New RensaTraFile

        Dim MIRStreamReader_Var As New System.IO.StreamReader(RensaTraFilePath)

        ' The path comes from the file actually opened, not from its ">File:" line.
        RensaTraFile.RensaTraFilePath = RensaTraFilePath

        'Read file settings
        LineText = MIRStreamReader_Var.ReadLine 'Info line of Sequence file
        If Split(LineText, vbTab)(0) <> ">Program Version:" Then
            MIRStreamReader_Var.Close()
            Return Nothing
        End If

        ' Settings lines run up to ">Hairpins:". Each non-blank one must hold a tab, because its
        ' second field is read directly.
        Do Until LineText = ">Hairpins:"

            If LineText <> "" Then

                Setting = Split(LineText, vbTab)(0)
                Value = Split(LineText, vbTab)(1)

                If Setting = ">Program Version:" Then

                    RensaTraFile.ProgVersion = Value

                ElseIf Setting = ">Scoring Algorithm Version:" Then

                    RensaTraFile.ScorAlgVersion = Val(Value)

                ElseIf Setting = ">File:" Then
                    ' ">File:" and ">Size:" are skipped: the name comes from the opened path and
                    ' the size from the sequence read later.
                    GoTo EndLoop
                ElseIf Setting = ">Source:" Then
                    RensaTraFile.SourceFileName = Value
                ElseIf Setting = ">Orientation:" Then

                    ' Unknown text leaves the Byte at its default of 0, Direct; the same holds for
                    ' Conformation below.
                    If Value = "Direct" Then
                        RensaTraFile.Properties.Orientation = 0
                    ElseIf Value = "Reverse" Then
                        RensaTraFile.Properties.Orientation = 1
                    ElseIf Value = "Both" Then
                        RensaTraFile.Properties.Orientation = 2
                    End If

                ElseIf Setting = ">Conformation:" Or Setting = ">Configuration:" Then 'Conform = 1 (circular) or 0 (linear)

                    ' The labels ">Conformation:" and ">Configuration:" both lead here. Only the
                    ' exact words Linear and Circular change the value.
                    If Value = "Linear" Then
                        RensaTraFile.Properties.Conformation = 0
                    ElseIf Value = "Circular" Then
                        RensaTraFile.Properties.Conformation = 1
                    End If

                ElseIf Setting = ">Size:" Then
                    GoTo EndLoop
                ElseIf Setting = ">WindowSize:" Then
                    RensaTraFile.Properties.WindowSize = Val(Value)
                ElseIf Setting = ">StepSize:" Then
                    RensaTraFile.Properties.StepSize = Val(Value)
                ElseIf Setting = ">MinHPSize:" Then
                    RensaTraFile.Properties.MinHPSize = Val(Value)
                ElseIf Setting = ">MaxHPSize:" Then
                    RensaTraFile.Properties.MaxHPSize = Val(Value)
                ElseIf Setting = ">MinBScore:" Then
                    RensaTraFile.Properties.MinBScore = Val(Value)
                ElseIf Setting = ">MaxBScore:" Then
                    RensaTraFile.Properties.MaxBScore = Val(Value)
                ElseIf Setting = ">MinRScore:" OrElse Setting = ">MinScore:" Then
                    ' The label ">MinScore:" fills the same MinRScore field.
                    RensaTraFile.Properties.MinRScore = Val(Value)
                ElseIf Setting = ">MaxRScore:" Then
                    RensaTraFile.Properties.MaxRScore = Val(Value)
                ElseIf Setting = ">noLP:" Then
                    ' Only the exact text "True" sets noLP. Write_RensaTraFile writes
                    ' Boolean.ToString, which gives "True" or "False".
                    If Value = "True" Then RensaTraFile.Properties.noLP = True Else RensaTraFile.Properties.noLP = False
                ElseIf Setting = ">MaxScoreLen:" Then
                    RensaTraFile.Properties.MaxScoreLen = Val(Value)
                ElseIf Setting = ">MaxCompRepLen:" Then
                    RensaTraFile.Properties.MaxRepLen = Val(Value)
                ElseIf Setting = ">MaxCompSubLen:" Then
                    RensaTraFile.Properties.MaxSubLen = Val(Value)
                ElseIf Setting = ">Filters:" Then
                    ' Write_RensaTraFile writes no ">Filters:" line, so the filters stay at the
                    ' HairpinFilter defaults unless a file carries one. FromString ignores a line
                    ' that does not split into eight parts.
                    RensaTraFile.Filters.FromString(Value)
                End If

            End If

EndLoop:
            LineText = MIRStreamReader_Var.ReadLine 'Info line of Sequence file
            ' Reaching the end before ">Hairpins:" means there is no hairpin section, so the file
            ' is rejected.
            If IsNothing(LineText) Then
                MIRStreamReader_Var.Close()
                Return Nothing
            End If

        Loop

        'Read hairpins (skip header line)
        HPInfo = MIRStreamReader_Var.ReadLine
        ' The read above skips the column header written after ">Hairpins:"; this one gets the
        ' first row.
        HPInfo = MIRStreamReader_Var.ReadLine
        HPCnt = 0

        ' Rows run until ">Sequence:" or the end of the file; blank rows are skipped.
        Do While Not IsNothing(HPInfo) AndAlso HPInfo <> ">Sequence:"

            If HPInfo = "" Then
            Else

                HPCnt = HPCnt + 1
                ReDim Preserve RepArr(HPCnt - 1)
                ReDim Preserve SubArr(HPCnt - 1)

                Hairpin = New Hairpin
                Hairpin.ParentFile = RensaTraFile
                ' Columns 0 to 13 are read, so each row needs at least 14 tab-separated fields.
                ' The ApexPos column written after them is not read.
                HPArr = Split(HPInfo, vbTab)
                Hairpin.StatSettings = RensaTraFile.StatSettings

                Hairpin.Number = Val(HPArr(0))
                Hairpin.Name = HPArr(1)
                If HPArr(2) = "D" Then
                    Hairpin.Orientation = 0
                Else
                    Hairpin.Orientation = 1
                End If
                Hairpin.HPClass = HPArr(3)
                If HPArr(4) <> "" Then
                    ' Parent, repeat and sub numbers stay as text here and are linked once all
                    ' rows exist.
                    Hairpin.ParentNumStr = HPArr(4)
                Else
                    Hairpin.ParentNumStr = ""
                End If
                Hairpin.RepStr = HPArr(5)
                Hairpin.SubStr = HPArr(6)
                ' The file holds StartPos_Abs, so a reloaded hairpin's StartPos is already within
                ' the sequence.
                Hairpin.StartPos = Val(HPArr(7))
                Hairpin.Size_Val = Val(HPArr(8))
                Hairpin.RefScore = Val(HPArr(9))
                ' RefScore is copied into both OrgRefScore and Org_RefScore, and BasScore into
                ' Org_BasScore. This keeps the loaded values separate from RefScore and BasScore.
                Hairpin.OrgRefScore = Hairpin.RefScore
                Hairpin.BasScore = Val(HPArr(10))
                Hairpin.Energy = Val(HPArr(11))
                Hairpin.FoldString = HPArr(12)
                Hairpin.Org_RefScore = Hairpin.RefScore
                Hairpin.Org_BasScore = Hairpin.BasScore

                'Windows
                If HPArr(13) <> "" Then
                    ' Window numbers are separated by ", ". Example: "3, 4, 5" becomes {3, 4, 5}.
                    ' An empty column leaves Windows as Nothing, and WindowCount then fails on
                    ' UBound.
                    ReDim Str_Windows(UBound(Split(HPArr(13), ", ")))
                    For CountX = 0 To UBound(Split(HPArr(13), ", "))
                        Str_Windows(CountX) = Val(Split(HPArr(13), ", ")(CountX))
                    Next
                    Hairpin.Windows = Str_Windows
                Else
                    Hairpin.Windows = Nothing
                End If

                ' AddHairpin sets OwnerProperties to this file's Properties, which Sequence and
                ' the position methods need.
                RensaTraFile.AddHairpin(Hairpin)

            End If

            HPInfo = MIRStreamReader_Var.ReadLine

        Loop

        'Read sequence into temporary file
        TmpFile = IO.Path.GetTempFileName
        ' The sequence lines are copied to a temporary file so GenBankFile.ReadFile can parse them
        ' from a path; the file is deleted after parsing.
        TmpWriter = New IO.StreamWriter(TmpFile)

        Do
            LineText = MIRStreamReader_Var.ReadLine
            ' Three end markers are accepted; ">End of File" is the one Write_RensaTraFile writes.
            If IsNothing(LineText) Or LineText = ">End Sequence" Or LineText = ">End Source" Or LineText = ">End of File" Then Exit Do
            TmpWriter.WriteLine(LineText)
        Loop

        TmpWriter.Close()
        ' The sequence becomes available through Properties.Sequence only after this line.
        RensaTraFile.Properties.SourceFile = GenBankFile.ReadFile(TmpFile, False)
        IO.File.Delete(TmpFile)
        MIRStreamReader_Var.Close()

        'Link parents, repeats and subs
        For CountX = 0 To HPCnt - 1

            ' Links look up Hairpins by number minus 1, so each row's number must equal its
            ' 1-based row position. Example: ParentNumStr "12" links to Hairpins(11), the twelfth
            ' row read.
            Hairpin = RensaTraFile.Hairpins(CountX)

            If Hairpin.ParentNumStr <> "" Then
                Hairpin.Parent = RensaTraFile.Hairpins(Val(Hairpin.ParentNumStr) - 1)
            End If

            If Hairpin.RepStr <> "" Then
                For Each RepStr In Split(Hairpin.RepStr, ", ")
                    ' Each referenced hairpin is added by reference. The target's own lists are
                    ' not updated here, since every row lists its own links.
                    Hairpin.AddRepHP(RensaTraFile.Hairpins(Val(RepStr) - 1))
                Next
            End If

            If Hairpin.SubStr <> "" Then
                For Each SubStr In Split(Hairpin.SubStr, ", ")
                    Hairpin.AddSubHP(RensaTraFile.Hairpins(Val(SubStr) - 1))
                Next
            End If

        Next

        Return RensaTraFile

    End Function

    ''' <summary>
    ''' Overwrites the file at RensaTraFilePath with the settings, one row per hairpin and the sequence,
    ''' in the layout Read_RensaTraFile expects.
    ''' </summary>
    Sub Write_RensaTraFile(Optional ByVal WinCntPerc As Boolean = False)

        ' Same culture switch as in Read_RensaTraFile. RefScore and Energy are concatenated with the
        ' current culture, and Val can only read them back if the separator is ".".
        If System.Windows.Forms.Application.CurrentCulture.Name <> "en-US" Then System.Windows.Forms.Application.CurrentCulture = New System.Globalization.CultureInfo("en-US")

        Dim Counter As Integer = Nothing
        Dim OrientStr As String
        Dim ConformStr As String
        If Properties.Orientation = 0 Then
            OrientStr = "Direct"
        ElseIf Properties.Orientation = 1 Then
            OrientStr = "Reverse"
        ElseIf Properties.Orientation = 2 Then
            OrientStr = "Both"
        End If
        If Properties.Conformation = 0 Then
            ConformStr = "Linear"
        ElseIf Properties.Conformation = 1 Then
            ConformStr = "Circular"
        End If

        ' Opening the path this way truncates any existing file.
        Dim MIRStreamWriter_Var As New System.IO.StreamWriter(RensaTraFilePath)

        ' This line must stay first, because Read_RensaTraFile rejects a file whose first field is
        ' not ">Program Version:".
        MIRStreamWriter_Var.WriteLine(">Program Version:" & vbTab & ProgVersion)
        MIRStreamWriter_Var.WriteLine(">Scoring Algorithm Version:" & vbTab & ScorAlgVersion)
        MIRStreamWriter_Var.WriteLine(">File:" & vbTab & RensaTraFileName())
        MIRStreamWriter_Var.WriteLine(">Source:" & vbTab & SourceFileName)
        MIRStreamWriter_Var.WriteLine(">Orientation:" & vbTab & OrientToStr(Properties.Orientation))
        MIRStreamWriter_Var.WriteLine(">Conformation:" & vbTab & ConformStr)
        MIRStreamWriter_Var.WriteLine(">Size:" & vbTab & Len(Properties.Sequence))
        MIRStreamWriter_Var.WriteLine(">WindowSize:" & vbTab & CStr(Properties.WindowSize))
        MIRStreamWriter_Var.WriteLine(">StepSize:" & vbTab & CStr(Properties.StepSize))
        MIRStreamWriter_Var.WriteLine(">MinHPSize:" & vbTab & SettValToStr(Properties.MinHPSize))
        MIRStreamWriter_Var.WriteLine(">MaxHPSize:" & vbTab & SettValToStr(Properties.MaxHPSize))
        MIRStreamWriter_Var.WriteLine(">MinBScore:" & vbTab & SettValToStr(Properties.MinBScore))
        MIRStreamWriter_Var.WriteLine(">MaxBScore:" & vbTab & SettValToStr(Properties.MaxBScore))
        MIRStreamWriter_Var.WriteLine(">MinRScore:" & vbTab & SettValToStr(Properties.MinRScore))
        MIRStreamWriter_Var.WriteLine(">MaxRScore:" & vbTab & SettValToStr(Properties.MaxRScore))
        MIRStreamWriter_Var.WriteLine(">noLP:" & vbTab & Properties.noLP.ToString)
        MIRStreamWriter_Var.WriteLine(">MaxScoreLen:" & vbTab & SettValToStr(Properties.MaxScoreLen))
        MIRStreamWriter_Var.WriteLine(">MaxCompRepLen:" & vbTab & SettValToStr(Properties.MaxRepLen))
        MIRStreamWriter_Var.WriteLine(">MaxCompSubLen:" & vbTab & SettValToStr(Properties.MaxSubLen))
        ' The reader skips this blank line.
        MIRStreamWriter_Var.WriteLine()

        MIRStreamWriter_Var.WriteLine(">Hairpins:")
        ' The reader discards this header and reads columns by position, so new columns belong
        ' after ">Windows", where ">ApexPos" already sits.
        MIRStreamWriter_Var.WriteLine(">Number" & vbTab & ">Name" & vbTab & ">Orient" & vbTab & ">Class" & vbTab & ">Master" & vbTab & ">Reps" _
                          & vbTab & ">Subs" & vbTab & ">Start" & vbTab & ">Size" & vbTab & ">Rscore" & vbTab & ">Bscore" & vbTab & ">Energy" & vbTab _
                          & ">Foldstr" & vbTab & ">Windows" & vbTab & ">ApexPos")

        Dim HPStr_Sub As String
        Dim HPStr_Rep As String
        Dim HPStr_Wind As String
        Dim ParentNumStr As String

        ' Requires each hairpin to have Windows, since they are enumerated without a check.
        If Not IsNothing(Me.Hairpins) Then
            For Each HP As Hairpin In Me.Hairpins

                HPStr_Sub = ""
                HPStr_Rep = ""
                HPStr_Wind = ""

                'Create Sub_HP string
                If Not IsNothing(HP.Sub_HPs) Then
                    For Each SubHP As Hairpin In HP.Sub_HPs
                        If HPStr_Sub <> "" Then HPStr_Sub = HPStr_Sub & ", "
                        ' Links are written as hairpin Numbers joined by ", ", matching the
                        ' reader's split and its number-minus-one lookup.
                        HPStr_Sub = HPStr_Sub & SubHP.Number
                    Next
                End If

                'Create Repeat_HP string
                If Not IsNothing(HP.Repeat_HPs) Then
                    For Each RepHP As Hairpin In HP.Repeat_HPs
                        If HPStr_Rep <> "" Then HPStr_Rep = HPStr_Rep & ", "
                        HPStr_Rep = HPStr_Rep & RepHP.Number
                    Next
                End If

                'Create window string
                For Each Wnd As Integer In HP.Windows
                    If HPStr_Wind <> "" Then HPStr_Wind = HPStr_Wind & ", "
                    HPStr_Wind = HPStr_Wind & Wnd
                Next

                'Write string
                If HP.Number <> 0 Then
                    ' Hairpins numbered 0 are left out of the file, though their window list is
                    ' still built above.
                    If IsNothing(HP.Parent) Then
                        ParentNumStr = ""
                    Else
                        ParentNumStr = HP.Parent.Number
                    End If
                    ' Start is StartPos_Abs, the wrapped start, and Size comes from Size().
                    ' RefScore and Energy follow the culture set at the top.
                    MIRStreamWriter_Var.WriteLine(HP.Number & vbTab & HP.Name & vbTab & HPOrientToStr(HP.Orientation) _
                                                  & vbTab & HP.HPClass & vbTab & ParentNumStr & vbTab & HPStr_Rep _
                                                  & vbTab & HPStr_Sub & vbTab & HP.StartPos_Abs & vbTab & HP.Size _
                                                  & vbTab & HP.RefScore & vbTab & HP.BasScore _
                                                  & vbTab & HP.Energy & vbTab & HP.FoldString & vbTab & HPStr_Wind _
                                                  & vbTab & HP.ApexPos)

                End If

            Next
        End If

        MIRStreamWriter_Var.WriteLine()

        MIRStreamWriter_Var.WriteLine(">Sequence:")
        ' The sequence is written from Properties, so SourceFile must be loaded.
        MIRStreamWriter_Var.WriteLine(Sequence)
        ' Written without a line break; the reader still takes it as a line of its own at the end.
        MIRStreamWriter_Var.Write(">End of File")


        MIRStreamWriter_Var.Close()

    End Sub

    ''' <summary>
    ''' Writes a human-readable report to RensaTraFilePath, replacing its content. It contains the
    ''' settings, one row per hairpin, then one row per distinct apex position and orientation.
    ''' </summary>
    Function Write_RensaTraTextFile()

        Dim Counter As Integer = 0
        Dim HPIndexStr As String
        Dim OrientStr As String
        If Properties.Orientation = 0 Then
            OrientStr = "Direct"
        ElseIf Properties.Orientation = 1 Then
            OrientStr = "Reverse"
        ElseIf Properties.Orientation = 2 Then
            OrientStr = "Both"
        End If
        Dim ConformStr As String
        If Properties.Conformation = 0 Then
            ConformStr = "Linear"
        ElseIf Properties.Conformation = 1 Then
            ConformStr = "Circular"
        End If

        ' Unlike Write_RensaTraFile, this method switches no culture, so decimals follow the
        ' current culture.
        Dim MIRStreamWriter_Var As New System.IO.StreamWriter(RensaTraFilePath)

        MIRStreamWriter_Var.WriteLine(">Program Version:" & vbTab & ProgVersion)
        MIRStreamWriter_Var.WriteLine(">Scoring Algorithm Version:" & vbTab & ScorAlgVersion)
        MIRStreamWriter_Var.WriteLine(">File:" & vbTab & RensaTraFileName())
        MIRStreamWriter_Var.WriteLine(">Source:" & vbTab & SourceFileName)
        MIRStreamWriter_Var.WriteLine(">Orientation:" & vbTab & OrientToStr(Properties.Orientation))
        MIRStreamWriter_Var.WriteLine(">Conformation:" & vbTab & ConformStr)
        MIRStreamWriter_Var.WriteLine(">Size:" & vbTab & Len(Properties.Sequence))
        MIRStreamWriter_Var.WriteLine(">WindowSize:" & vbTab & Properties.WindowSize)
        MIRStreamWriter_Var.WriteLine(">StepSize:" & vbTab & Properties.StepSize)
        MIRStreamWriter_Var.WriteLine(">MinHPSize:" & vbTab & SettValToStr(Properties.MinHPSize))
        MIRStreamWriter_Var.WriteLine(">MaxHPSize:" & vbTab & SettValToStr(Properties.MaxHPSize))
        ' The labels here differ from Write_RensaTraFile's: ">Min BScore:" and ">Min RScore:"
        ' contain a space, and noLP and the maximum scores are absent. The reader does not match
        ' these labels.
        MIRStreamWriter_Var.WriteLine(">Min BScore:" & vbTab & SettValToStr(Properties.MinBScore))
        MIRStreamWriter_Var.WriteLine(">Min RScore:" & vbTab & SettValToStr(Properties.MinRScore))
        MIRStreamWriter_Var.WriteLine(">MaxScoreLen:" & vbTab & SettValToStr(Properties.MaxScoreLen))
        MIRStreamWriter_Var.WriteLine(">MaxCompRepLen:" & vbTab & SettValToStr(Properties.MaxRepLen))
        MIRStreamWriter_Var.WriteLine(">MaxCompSubLen:" & vbTab & SettValToStr(Properties.MaxSubLen))
        MIRStreamWriter_Var.WriteLine()

        If Not IsNothing(Hairpins) Then

            MIRStreamWriter_Var.WriteLine(">Hairpins:")
            MIRStreamWriter_Var.WriteLine(">Number" & vbTab & ">Name" & vbTab & ">Orient." & vbTab & ">Class" & vbTab & ">Master" & vbTab & ">Reps" _
                              & vbTab & ">Subs" & vbTab & ">Start" & vbTab & ">Apex Pos." & vbTab & ">Size" & vbTab & ">Bscore" & vbTab & ">Rscore" _
                              & vbTab & ">Wind.Cnt." & vbTab & ">Wind.Cnt.Abs." & vbTab & ">Foldstr" & vbTab & ">Windows")

            Dim HPStr_Sub As String
            Dim HPStr_Rep As String
            Dim HPStr_Wind As String
            Dim ParentNumStr As String
            Dim StartPos As Integer
            Dim HPClass As String

            For Each HP As Hairpin In Hairpins

                HPStr_Sub = ""
                HPStr_Rep = ""
                HPStr_Wind = ""
                HPClass = ""
                ' For reverse hairpins the higher end, EndPos_Abs, is shown, because their
                ' sequence is read from that end.
                If HP.Orientation = 0 Then
                    StartPos = HP.StartPos_Abs
                ElseIf HP.Orientation = 1 Then
                    StartPos = HP.EndPos_Abs
                End If
                ' Classes collapse to M (MM, RM) or S (MS, RS); any other class shows as empty.
                If HP.HPClass = "MM" OrElse HP.HPClass = "RM" Then
                    HPClass = "M"
                ElseIf HP.HPClass = "MS" OrElse HP.HPClass = "RS" Then
                    HPClass = "S"
                End If

                'Create Sub_HP string
                If Not IsNothing(HP.Sub_HPs) Then
                    For Each SubHP As Hairpin In HP.Sub_HPs
                        If HPStr_Sub <> "" Then HPStr_Sub = HPStr_Sub & ", "
                        HPStr_Sub = HPStr_Sub & SubHP.Number
                    Next
                End If

                'Create Repeat_HP string
                If Not IsNothing(HP.Repeat_HPs) Then
                    For Each RepHP As Hairpin In HP.Repeat_HPs
                        If HPStr_Rep <> "" Then HPStr_Rep = HPStr_Rep & ", "
                        HPStr_Rep = HPStr_Rep & RepHP.Number
                    Next
                End If

                'Create window string
                For Each Wnd As Integer In HP.Windows
                    If HPStr_Wind <> "" Then HPStr_Wind = HPStr_Wind & ", "
                    HPStr_Wind = HPStr_Wind & Wnd
                Next

                'Write string
                If HP.Number <> 0 Then
                    If IsNothing(HP.Parent) Then
                        ParentNumStr = ""
                    Else
                        ParentNumStr = HP.Parent.Number
                    End If
                    ' Wind.Cnt. is the hairpin's own window count. Wind.Cnt.Abs. is WindowCountAll
                    ' without the size limit, so a sub hairpin shows its family's total.
                    MIRStreamWriter_Var.WriteLine(HP.Number & vbTab & HP.Name & vbTab & HPOrientToStr(HP.Orientation) _
                                                  & vbTab & HPClass & vbTab & ParentNumStr & vbTab & HPStr_Rep _
                                                  & vbTab & HPStr_Sub & vbTab & StartPos & vbTab & HP.ApexPosAbs _
                                                  & vbTab & HP.Size & vbTab & HP.BasScore _
                                                  & vbTab & Math.Round(HP.RefScore, 2) & vbTab & HP.WindowCount _
                                                  & vbTab & HP.WindowCountAll(False) & vbTab & HP.FoldString & vbTab & HPStr_Wind)

                End If

            Next

            MIRStreamWriter_Var.WriteLine()
            MIRStreamWriter_Var.WriteLine(">Apex Positions")
            MIRStreamWriter_Var.WriteLine(">Number" & vbTab & ">Apex Pos." & vbTab & ">Orient." & vbTab & ">Max. Bscore" & vbTab & ">Max. Rscore" & vbTab & ">Hairpin Cnt." & vbTab & ">Hairpins")

            ' Write out apex data
            ' Create hairpin array

            Dim ReturnCode As Boolean
            ' HPs is a separate array, so sorting it leaves the order of Hairpins alone. The split
            ' at OrientChange works only when each orientation forms a single block.
            Dim HPArr(UBound(Hairpins)) As Object
            Dim HPs(UBound(Hairpins)) As Hairpin

            ' Hairpins(0) needs a non-empty array; Nothing was ruled out above.
            Dim LastHP As Hairpin = Hairpins(0)
            Dim CurOrient As Byte = LastHP.Orientation
            Dim OrientChange As Integer
            Dim Index As Integer


            For Index = 0 To UBound(Hairpins) Step 1

                HPs(Index) = Hairpins(Index)
                LastHP = Hairpins(Index)
                If LastHP.Orientation <> CurOrient Then
                    OrientChange = Index
                    CurOrient = LastHP.Orientation
                End If

                HPArr(Index) = LastHP.ApexPosAbs

            Next

            ' Each orientation block is sorted by ApexPosAbs, so equal apexes of one orientation
            ' end up next to each other.
            Array.Sort(HPArr, HPs, 0, OrientChange)
            Array.Sort(HPArr, HPs, OrientChange, UBound(HPs) - OrientChange + 1)

            Dim BSScore As Double = 0
            Dim RXScore As Double = 0
            Dim HPIndexStart As Integer
            Dim HPIndexLast As Integer
            Dim CurHP As Hairpin
            Index = 0

            ' Walks runs of neighbours that share orientation and ApexPosAbs, keeping the highest
            ' BasScore and RefScore of each run. Example: direct hairpins 3 (apex 120, B 30, R
            ' 5.5) and 7 (apex 120, B 40, R 4.1) give one row, "120, D, 40, 5.5, 2", followed by
            ' both numbers in their sorted order.
            Do Until Index > UBound(HPs)

                LastHP = HPs(Index)
                HPIndexStart = Index
                HPIndexLast = Index
                BSScore = LastHP.BasScore
                RXScore = LastHP.RefScore

                Do Until HPIndexLast + 1 > UBound(HPs)

                    CurHP = HPs(HPIndexLast + 1)
                    If CurHP.Orientation <> LastHP.Orientation Then Exit Do
                    If CurHP.ApexPosAbs <> LastHP.ApexPosAbs Then Exit Do

                    If CurHP.BasScore > BSScore Then BSScore = CurHP.BasScore
                    If CurHP.RefScore > RXScore Then RXScore = CurHP.RefScore

                    HPIndexLast = HPIndexLast + 1

                Loop

                HPIndexStr = ""
                For y = HPIndexStart To HPIndexLast

                    LastHP = HPs(y)
                    If y > HPIndexStart Then HPIndexStr = HPIndexStr & ", "
                    HPIndexStr = HPIndexStr & LastHP.Number

                Next

                ' LastHP is now the final member of the run, so its apex and orientation stand for
                ' the whole run.
                MIRStreamWriter_Var.WriteLine(LastHP.ApexPosAbs & vbTab _
                      & HPOrientToStr(LastHP.Orientation) & vbTab _
                      & BSScore & vbTab _
                      & Math.Round(RXScore, 2) & vbTab _
                      & (HPIndexLast - HPIndexStart + 1) & vbTab _
                      & HPIndexStr)

                ' The next run starts right after this one, so every hairpin appears in exactly
                ' one row.
                Index = HPIndexLast + 1

            Loop

        Else

            MIRStreamWriter_Var.WriteLine("No Hairpins found")

        End If

        MIRStreamWriter_Var.WriteLine()

        MIRStreamWriter_Var.Write(">End of File")
        MIRStreamWriter_Var.Close()


    End Function

    ''' <summary>
    ''' Scan settings shared by a file, its windows and its hairpins. Orientation is 0 for direct, 1
    ''' for reverse and 2 for both; Conformation is 0 for linear and 1 for circular. Limits use 0
    ''' for none, matching SettValToStr.
    ''' </summary>
    Public Class RensaTraFileProperties

        'Info used for both Mirage and VMirage files
        Public SeqID As String
        Public Orientation As Byte
        Public Conformation As Byte 'Linear or Circular
        Public WindowSize As Integer
        Public StepSize As Integer
        Public MinHPSize As Integer
        Public MaxHPSize As Integer
        Public MinRScore As Integer
        Public MaxRScore As Integer
        Public MinBScore As Integer
        Public MaxBScore As Integer
        Public MinWinCnt As Integer
        Public noLP As Boolean
        Public MaxScoreLen As Integer
        Public MaxSubLen As Integer
        Public MaxRepLen As Integer
        ''' <summary>
        ''' Set by Read_RensaTraFile from the sequence section; Sequence reads through it.
        ''' </summary>
        Public SourceFile As GenBankFile
        ''' <summary>
        ''' The same object as the owning file's Filters, set in the file's constructor.
        ''' </summary>
        Public Filters As HairpinFilter

        Public Function Sequence() As String
            Return SourceFile.Sequence
        End Function

    End Class

    ''' <summary>
    ''' One scan window, identified by its 1-based Number. Its positions are derived from Number and
    ''' OwnerProperties, and the hairpins added to it are kept in Hairpins_Val.
    ''' </summary>
    Public Class Window

        Public Number As Integer
        Public OwnerProperties As RensaTraFileProperties
        Private Hairpins_Val() As Hairpin

        ''' <summary>
        ''' The start is (Number-1)*StepSize+1. Past the end, a circular sequence wraps once: with
        ''' length 200 and step 20, window 11 starts at 201, which becomes 1. A linear sequence
        ''' gives Int(Len/StepSize+1)*StepSize instead: length 200 and step 30 give Int(7.67)*30 =
        ''' 210.
        ''' </summary>
        Public Function StartPos() As Integer

            Dim StartPos_Val As Integer
            StartPos_Val = (Number - 1) * OwnerProperties.StepSize + 1

            If StartPos_Val > Len(OwnerProperties.Sequence) Then
                If OwnerProperties.Conformation = 0 Then
                    StartPos_Val = Int(Len(OwnerProperties.Sequence) / OwnerProperties.StepSize + 1) * OwnerProperties.StepSize
                Else
                    StartPos_Val = StartPos_Val - Len(OwnerProperties.Sequence)
                End If
            End If

            Return StartPos_Val

        End Function

        ''' <summary>
        ''' The end is (Number-1)*StepSize+WindowSize. Linear sequences clip it to the length;
        ''' circular ones subtract the length once. Example: with length 200, step 20 and window
        ''' size 100, window 10 ends at 280, which gives 200 when linear and 80 when circular.
        ''' </summary>
        Public Function EndPos() As Integer

            Dim EndPos_Val As Integer
            EndPos_Val = (Number - 1) * OwnerProperties.StepSize + OwnerProperties.WindowSize

            If EndPos_Val > Len(OwnerProperties.Sequence) Then
                If OwnerProperties.Conformation = 0 Then
                    EndPos_Val = Len(OwnerProperties.Sequence)
                Else
                    EndPos_Val = EndPos_Val - Len(OwnerProperties.Sequence)
                End If
            End If

            Return EndPos_Val

        End Function

        ''' <summary>
        ''' Circular windows always span WindowSize. Linear ones are cut at the end, so window 10 of
        ''' the example above (181 to 200) has size 20. Other Conformation values return 0.
        ''' </summary>
        Public Function Size() As Integer

            If OwnerProperties.Conformation = 1 Then
                Return OwnerProperties.WindowSize
            ElseIf OwnerProperties.Conformation = 0 Then
                Return EndPos() - StartPos() + 1
            End If

        End Function

        ''' <summary>
        ''' True only for a circular window whose unwrapped start lies inside the sequence and whose
        ''' end runs past it, such as 181 to 280 on length 200. Every other case returns the default
        ''' False.
        ''' </summary>
        Public Function OverlapsWithOrigin() As Boolean
            Dim StartPos_Val As Integer
            Dim EndPos_Val As Integer
            If OwnerProperties.Conformation = 1 Then

                StartPos_Val = (Number - 1) * OwnerProperties.StepSize + 1
                EndPos_Val = (Number - 1) * OwnerProperties.StepSize + OwnerProperties.WindowSize
                If StartPos_Val <= Len(OwnerProperties.Sequence) AndAlso EndPos_Val > Len(OwnerProperties.Sequence) Then
                    Return True
                End If

            End If
        End Function

        ''' <summary>
        ''' When the end is not after the start, the window crosses the origin. It is then built
        ''' from the tail starting at WinStart plus the head up to WinEnd: 181 to 200, then 1 to 80,
        ''' in the example. Reverse orientation complements the joined text.
        ''' </summary>
        Public Function GetSequence(Optional Orientation As Byte = 0) As String

            Dim WinStart As Integer = StartPos()
            Dim WinEnd As Integer = EndPos()
            Dim Win_Seq

            If WinEnd > WinStart Then
                Win_Seq = Mid(OwnerProperties.Sequence, WinStart, Size)
            Else
                Win_Seq = Mid(OwnerProperties.Sequence, WinStart, Len(OwnerProperties.Sequence) - WinStart + 1) & Mid(OwnerProperties.Sequence, 1, WinEnd)
            End If

            If Orientation = 1 Then Win_Seq = Mod_NucOps.RevCompSeq(Win_Seq)

            Return Win_Seq
        End Function

        ''' <summary>
        ''' The fold string matches the oriented window sequence, so its positions are local to that
        ''' text.
        ''' </summary>
        Public Function GetFoldString(Optional Orientation As Byte = 0) As String

            Return Mod_RNAFold.RNAFold(GetSequence(Orientation))

        End Function

        Public Function AddHairpin(Optional AddHP As Hairpin = Nothing)

            If IsNothing(Hairpins_Val) Then
                ReDim Hairpins_Val(0)
            Else
                ReDim Preserve Hairpins_Val(UBound(Hairpins_Val) + 1)
            End If

            If Not IsNothing(AddHP) Then
                Hairpins_Val(UBound(Hairpins_Val)) = AddHP
            Else
                Hairpins_Val(UBound(Hairpins_Val)) = New Hairpin
            End If

            Return Hairpins_Val(UBound(Hairpins_Val))

        End Function

        ''' <summary>
        ''' Orient is an Object. Leaving it out gives Nothing and returns all hairpins, while a
        ''' passed 0 is a boxed value, not Nothing, and selects direct hairpins. Returns Nothing
        ''' when nothing matches.
        ''' </summary>
        Public Function Hairpins(Optional ByVal Orient As Object = Nothing) As Hairpin()

            If IsNothing(Hairpins_Val) Then Return Hairpins_Val
            If IsNothing(Orient) Then Return Hairpins_Val

            Dim RetArr() As Hairpin
            Dim RetCnt As Integer = 0
            For Each HP As Hairpin In Hairpins_Val

                If HP.Orientation = Orient Then

                    RetCnt = RetCnt + 1
                    ReDim Preserve RetArr(RetCnt - 1)
                    RetArr(RetCnt - 1) = HP

                End If

            Next

            Return RetArr

        End Function

        ''' <summary>
        ''' Finds hairpins in the window's fold string, which is computed unless one is passed, and
        ''' maps their local positions to absolute starts. Returns Nothing when
        ''' Mod_AnalyzeStructure.FindHairpins returns Nothing or when every entry is skipped.
        ''' </summary>
        Public Function GetHairpins(Optional Orientation As Byte = 0, Optional FoldString As String = "", Optional OnlyAbsHPs As Boolean = False) As Hairpin()


            'Get (local) foldstring

            'Find all hairpins in new foldstring
            Dim WinStart As Integer
            Dim HpArr As Object
            Dim HairpinData As Object
            Dim HpStart As Object
            Dim HpEnd As Object
            Dim HpSize As Object

            WinStart = StartPos()
            If FoldString = "" Then FoldString = GetFoldString(Orientation)

            ' The result is read as a two-dimensional array with one column per hairpin. Row 0 is
            ' the start and row 1 the end, both 1-based on the fold string, and row 4 is the
            ' number.
            HpArr = Mod_AnalyzeStructure.FindHairpins(FoldString, 0, 0, 0, False)

            'Add (abs) HP's to current window only
            If Not IsNothing(HpArr) Then

                Dim CurHP As New Hairpin
                Dim HPs() As Hairpin

                For HpCnt As Integer = 0 To UBound(HpArr, 2)

                    If OnlyAbsHPs Then
                        ' With OnlyAbsHPs set, entries whose row 6 holds a value are skipped.
                        If Not IsNothing(HpArr(6, HpCnt)) Then
                            Continue For
                        End If
                    End If

                    HpStart = HpArr(0, HpCnt)
                    HpEnd = HpArr(1, HpCnt)
                    HpSize = HpEnd - HpStart + 1

                    CurHP.FoldString = Mid(FoldString, HpStart, HpSize)
                    If Orientation = 0 Then
                        ' Direct example: local position 5 in a window starting at 181 gives 185.
                        CurHP.StartPos = HpStart + WinStart - 1
                    ElseIf Orientation = 1 Then
                        ' The fold string reads the window backwards, so the hairpin's lowest
                        ' forward position is WinEnd - HpEnd + 1. Example: WinEnd 80 and HpEnd 90
                        ' give -9, which wraps to 191 on length 200.
                        Dim WinEnd As Integer = EndPos()
                        CurHP.StartPos = WinEnd - HpEnd + 1
                        If CurHP.StartPos <= 0 Then CurHP.StartPos = CurHP.StartPos + Len(OwnerProperties.Sequence)

                    End If

                    CurHP.Size_Val = HpSize
                    CurHP.Number = HpArr(4, HpCnt)
                    CurHP.Orientation = Orientation

                    'Finally: Add hairpin
                    If IsNothing(HPs) Then
                        ReDim HPs(0)
                    Else
                        ReDim Preserve HPs(UBound(HPs) + 1)
                    End If

                    ' CurHP is one object reused for every entry; each stored entry is the result
                    ' of its Clone.
                    HPs(UBound(HPs)) = CurHP.Clone

                Next HpCnt

                Return HPs

            End If

        End Function

    End Class

    ''' <summary>
    ''' A hairpin row: position, size, scores and links to a parent, repeats and subs. The Overloads
    ''' properties have the same names and signatures as the base members they hide, so code holding
    ''' a base-typed reference reads the base members instead.
    ''' </summary>
    Public Class Hairpin
        Inherits HairpinFile.Hairpin

        'Info used for both Mirage and VMirage files
        Private Num_Val As Integer
        Private Orient_Val As Byte
        Private Class_Val As String
        Private ParentNumStr_Val As String
        Private Parent_Val As Hairpin
        Private Rep_Val() As Hairpin
        Private Sub_Val() As Hairpin
        Private Start_Val As Integer
        ''' <summary>
        ''' Public; Read_RensaTraFile sets it directly and Size() returns it.
        ''' </summary>
        Public Size_Val As Integer
        Private RS_Val As Single
        Private BS_Val As Integer
        Public ScoreFiltPass As Boolean = True
        Public ParentFile As RensaTraFile
        ''' <summary>
        ''' Set by FilterHairpins: 1 for the highest RefScore among the filtered hairpins, or 0 when
        ''' ranking is off.
        ''' </summary>
        Public Rank As Integer

        Public Org_RefScore As Single
        Public Org_BasScore As Integer
        ''' <summary>
        ''' Comma-separated numbers from the file, resolved into Repeat_HPs and Sub_HPs after
        ''' loading.
        ''' </summary>
        Public RepStr As String
        Public SubStr As String

        'Info used for VMirage File
        Public OwnerProperties As RensaTraFileProperties

        ''' <summary>
        ''' Filled by SetCompData. The _FoldStr, _Seq and _StartAbs methods below read these as
        ''' 1-based offsets into the hairpin.
        ''' </summary>
        Public RepComp_Start As Integer
        Public RepComp_Size As Integer
        Public SubComp_Start As Integer
        Public SubComp_Size As Integer
        Public Score_Start As Integer
        Public Score_Size As Integer

        Public WinCntPerc As Integer
        Private Windows_Val() As Integer
        Private HPCluster_Val() As Hairpin
        Private ArrayHits_Val As Class_ArrayHits
        Private FiltPass_Val As Boolean
        Private ArrFiltPass_Val As Boolean
        Private RankData_Val As Class_RankData
        ''' <summary>
        ''' Untyped; holds the Single set through OrgRefScore.
        ''' </summary>
        Private _OrgRefScore

        Public Overloads Property Number As Integer
            Get
                Return Num_Val
            End Get
            Set(value As Integer)
                Num_Val = value
            End Set
        End Property

        Public Overloads Property Orientation As Byte
            Get
                Return Orient_Val
            End Get
            Set(value As Byte)
                Orient_Val = value
            End Set
        End Property
        Function OrientationToString() As String
            If Orientation = 0 Then Return "Direct"
            Return "Reverse"
        End Function

        Public Overloads Property HPClass As String
            Get
                Return Class_Val
            End Get
            Set(value As String)
                Class_Val = value
            End Set
        End Property

        Public Overloads Property ParentNumStr As String
            Get
                Return ParentNumStr_Val
            End Get
            Set(value As String)
                ParentNumStr_Val = value
            End Set
        End Property

        Public Overloads Property Parent As Hairpin
            Get
                Return Parent_Val
            End Get
            Set(value As Hairpin)
                Parent_Val = value
            End Set
        End Property

        ''' <summary>
        ''' Goes up one level only: a hairpin with a parent returns that parent, even if the parent
        ''' has a parent of its own.
        ''' </summary>
        Function FamilyParent() As Hairpin
            If IsNothing(Parent_Val) Then Return Me
            Return Parent_Val
        End Function


        ''' <summary>
        ''' Returns the family parent followed by its sub hairpins, sorted by StartPos. With
        ''' SizeLimit, subs outside the filter's MinSize and MaxSize are dropped, a limit of 0
        ''' meaning none; the parent is always kept. Without subs, the one-element array is returned
        ''' unsorted.
        ''' </summary>
        Function LocalFamily(ByVal SizeLimit As Boolean) As Hairpin()

            Dim ChckHP As Hairpin = FamilyParent()
            Dim RetVal(0) As Hairpin
            RetVal(0) = ChckHP
            Dim SortVals() As Object
            Dim SortHPs() As Hairpin
            Dim Index As Integer

            If Not IsNothing(ChckHP.Sub_HPs) Then

                For Each SubHP As Hairpin In ChckHP.Sub_HPs

                    If SizeLimit Then
                        ' The file filter is read through OwnerProperties, so OwnerProperties must
                        ' be set.
                        If OwnerProperties.Filters.MinSize = 0 Then
                        ElseIf SubHP.Size < OwnerProperties.Filters.MinSize Then
                            GoTo NxSub
                        End If
                    End If
                    If SizeLimit Then
                        If OwnerProperties.Filters.MaxSize = 0 Then
                        ElseIf SubHP.Size > OwnerProperties.Filters.MaxSize Then
                            GoTo NxSub
                        End If
                    End If

                    'Add
                    ReDim Preserve RetVal(UBound(RetVal) + 1)
                    RetVal(UBound(RetVal)) = SubHP
NxSub:
                Next

                'Sort on startpos
                ReDim SortVals(UBound(RetVal))
                For Index = 0 To UBound(RetVal)
                    SortVals(Index) = RetVal(Index).StartPos
                Next
                ' Sorts by raw StartPos, not StartPos_Abs. Array.Sort is not stable, so equal
                ' starts end up in no set order.
                Array.Sort(SortVals, RetVal)

            End If

            Return RetVal

        End Function

        Public Overloads Property Repeat_HPs As Hairpin()
            Get
                Return Rep_Val
            End Get
            Set(value As Hairpin())
                Rep_Val = value
            End Set
        End Property

        Public Overloads Property Sub_HPs As Hairpin()
            Get
                Return Sub_Val
            End Get
            Set(value As Hairpin())
                Sub_Val = value
            End Set
        End Property

        Function SubCount() As Integer
            If IsNothing(Sub_HPs) Then Return 0
            Return UBound(Sub_HPs) + 1
        End Function
        Function RepCount() As Integer
            If IsNothing(Repeat_HPs) Then Return 0
            Return UBound(Repeat_HPs) + 1
        End Function

        Public Overloads Property StartPos As Integer
            Get
                Return Start_Val
            End Get
            Set(value As Integer)
                Start_Val = value
            End Set
        End Property

        Public Overrides Function Size() As Integer
            Return Size_Val
        End Function

        Public Property OrgRefScore As Single
            Get
                Return _OrgRefScore
            End Get
            Set(value As Single)
                _OrgRefScore = value
            End Set
        End Property

        Public Overloads Property RefScore As Single
            Get
                Return RS_Val
            End Get
            Set(value As Single)
                RS_Val = value
            End Set
        End Property

        Public Overloads Property BasScore As Integer
            Get
                Return BS_Val
            End Get
            Set(value As Integer)
                BS_Val = value
            End Set
        End Property

        Public Property Windows As Integer()
            Get
                Return Windows_Val
            End Get
            Set(value As Integer())
                Windows_Val = value
            End Set
        End Property

        Public Property HPCluster As Hairpin()
            Get
                Return HPCluster_Val
            End Get
            Set(value As Hairpin())
                HPCluster_Val = value
            End Set
        End Property

        Public Property FiltPass As Boolean
            Get
                Return FiltPass_Val
            End Get
            Set(value As Boolean)
                FiltPass_Val = value
            End Set
        End Property

        Public Property ArrFiltPass As Boolean
            Get
                Return ArrFiltPass_Val
            End Get
            Set(value As Boolean)
                ArrFiltPass_Val = value
            End Set
        End Property

        Public Class Class_RankData

            Private SortVal_Val As Object
            Public Property SortVal As Object
                Get
                    Return SortVal_Val
                End Get
                Set(value As Object)
                    SortVal_Val = value
                End Set
            End Property

            Private RankAbs_Val As Integer
            Public Property RankAbs As Integer
                Get
                    Return RankAbs_Val
                End Get
                Set(value As Integer)
                    RankAbs_Val = value
                End Set
            End Property

            ''' <summary>
            ''' RankAbs is shifted by RankRelRnk - 1 when RankRelRnk is set. Example: RankAbs 3 with
            ''' RankRelRnk 2 gives 4; with RankRelRnk 0 it gives 3.
            ''' </summary>
            Function RankRel() As Integer
                If Not IsNothing(RankAbs) AndAlso RankRelRnk_Val <> 0 Then
                    Return RankAbs + RankRelRnk_Val - 1
                ElseIf Not IsNothing(RankAbs) Then
                    Return RankAbs
                Else
                    Return 0    'Error Value
                End If
            End Function
            Private RankRelRnk_Val As Integer
            Public Property RankRelRnk As Integer
                Get
                    Return RankRelRnk_Val
                End Get
                Set(value As Integer)
                    RankRelRnk_Val = value
                End Set
            End Property

            Private RankRelCnt_Val As Integer
            Public Property RankRelCnt As Integer
                Get
                    Return RankRelCnt_Val
                End Get
                Set(value As Integer)
                    RankRelCnt_Val = value
                End Set
            End Property

        End Class

        Public Property ArrayHits As Class_ArrayHits
            Get
                Return ArrayHits_Val
            End Get
            Set(value As Class_ArrayHits)
                ArrayHits_Val = value
            End Set
        End Property

        Public Property RankData As Class_RankData
            Get
                Return RankData_Val
            End Get
            Set(value As Class_RankData)
                RankData_Val = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the hairpin's bases from the shared sequence, crossing the origin when the
        ''' wrapped end lies before the start. Example: length 200, StartPos 195 and Size 12 give
        ''' 195 to 200 plus 1 to 6. Orientation 1 gives the reverse complement, and a negative
        ''' StartPos gives "". The setter stores nothing.
        ''' </summary>
        Public Overrides Property Sequence(Optional ByVal SupressMirs As Boolean = False) As String
            Get

                If StartPos < 0 Then Return ""

                Dim Sub_String
                If StartPos_Abs() < EndPos_Abs() Then
                    Sub_String = Mid(OwnerProperties.Sequence, StartPos_Abs(), Size())

                Else
                    Sub_String = Mid(OwnerProperties.Sequence(), StartPos_Abs(), Len(OwnerProperties.Sequence) - StartPos_Abs() + 1)
                    Sub_String = Sub_String & Mid(OwnerProperties.Sequence, 1, EndPos_Abs)

                End If

                If Orientation = 1 Then Sub_String = Mod_NucOps.RevCompSeq(Sub_String)

                Return Sub_String
            End Get
            Set(value As String)

            End Set
        End Property

        ''' <summary>
        ''' Builds a text panel: optional general lines, then an alignment of the size-limited local
        ''' family under one sequence line, then the text map of this hairpin's RNA sequence. Rows
        ''' are offset with dashes so each fold string sits under its bases, and padded to the width
        ''' of the sequence line.
        ''' </summary>
        Function GetInfoText(Optional GeneralInfo As Boolean = True) As String

            Dim RetVal As New IO.StringWriter
            Dim HeadStr As String
            Dim SeqStr As String
            Dim StrLenHead As Integer = 0
            Dim StrLenTotal As Integer = 0
            Dim FamArr() As Hairpin = LocalFamily(True)
            Dim MinStartPos As Integer

            Dim RowStr As Integer
            Dim RowSeq As String
            Dim MaxEndPos As Integer
            Dim EndPosAbs As Integer
            Dim StartPosAbs As Integer

            'General Info
            If GeneralInfo Then
                RetVal.WriteLine("Name: " & vbTab & vbTab & vbTab & Name)
                RetVal.WriteLine("Orientation: " & vbTab & vbTab & OrientationToString)
                RetVal.WriteLine("Location: " & vbTab & vbTab & vbTab & StartPos_Abs() & " - " & EndPos_Abs)
                RetVal.WriteLine("Size: " & vbTab & vbTab & vbTab & Size())
                RetVal.WriteLine("Score: " & vbTab & vbTab & vbTab & Math.Round(RefScore, 1))
                RetVal.WriteLine("Rank: " & vbTab & vbTab & vbTab & Rank)
                RetVal.WriteLine("Wind.Cnt (Abs.): " & vbTab & vbTab & WindowCount())
                RetVal.WriteLine("Wind.Cnt (Rel.): " & vbTab & vbTab & WindowCountAll(True))
                RetVal.WriteLine()
                RetVal.WriteLine()
            End If

            'Crop-lengths
            For Each RowHP As Hairpin In FamArr

                HeadStr = RowHP.Name
                If RowHP Is Me Then HeadStr = HeadStr & "*"
                HeadStr = HeadStr & " "
                If Len(HeadStr) > StrLenHead Then StrLenHead = Len(HeadStr)

                ' An Integer Nothing is 0, so the first row sets both bounds.
                If MinStartPos = Nothing Or RowHP.StartPos_Abs < MinStartPos Then MinStartPos = RowHP.StartPos_Abs
                If MaxEndPos = Nothing Or RowHP.EndPos_Abs > MaxEndPos Then MaxEndPos = RowHP.EndPos_Abs

            Next
            ' StrLenHead is the longest name plus star and space, and StrLenTotal adds the widest
            ' "(n)  " tag. Example: "hp1* " (5 characters) and "(12)  " (6 characters) give 11.
            StrLenTotal = StrLenHead

            For Each RowHP As Hairpin In FamArr
                HeadStr = "(" & RowHP.WindowCount & ")"
                HeadStr = HeadStr & "  "
                If Len(HeadStr) + StrLenHead > StrLenTotal Then StrLenTotal = Len(HeadStr) + StrLenHead
            Next

            SeqStr = ""
            SeqStr = SeqStr.PadRight(StrLenTotal, " ")
            RowSeq = SeqStr

            ' The family span is taken directly; it wraps across the origin when MinStartPos is
            ' after MaxEndPos, and is left blank otherwise.
            If MaxEndPos > MinStartPos And MaxEndPos <= Len(OwnerProperties.Sequence) Then
                SeqStr = Mid(OwnerProperties.Sequence(), MinStartPos, MaxEndPos - MinStartPos + 1)

            ElseIf MinStartPos > MaxEndPos Then
                SeqStr = Mid(OwnerProperties.Sequence(), MinStartPos, Len(OwnerProperties.Sequence) - MinStartPos + 1)
                SeqStr = SeqStr & Mid(OwnerProperties.Sequence, 1, MaxEndPos)

            Else
                SeqStr = ""

            End If
            ' For a reverse hairpin the span is reverse complemented, so the sequence line reads
            ' down from MaxEndPos.
            If Orientation = 1 Then SeqStr = Mod_NucOps.RevCompSeq(SeqStr)
            RowSeq = RowSeq & SeqStr
            RetVal.WriteLine(RowSeq)

            For Each RowHP As Hairpin In FamArr

                HeadStr = RowHP.Name
                If RowHP Is Me Then HeadStr = HeadStr & "*"
                HeadStr = HeadStr.PadRight(StrLenHead, " ")
                HeadStr = HeadStr & "(" & RowHP.WindowCount & ")"
                HeadStr = HeadStr.PadRight(StrLenTotal, " ")

                ' Direct rows are offset by their start minus MinStartPos; reverse rows by
                ' MaxEndPos minus their end, to match the reversed sequence line. Example:
                ' MinStartPos 100 and a row start of 112 give 12 dashes.
                If RowHP.Orientation = 0 Then
                    For RowStr = MinStartPos To RowHP.StartPos_Abs - 1 Step 1
                        HeadStr = HeadStr & "-"
                    Next

                Else
                    For RowStr = RowHP.EndPos_Abs To MaxEndPos - 1 Step 1
                        HeadStr = HeadStr & "-"
                    Next
                End If

                HeadStr = HeadStr & RowHP.FoldString

                ' Trailing dashes fill the row to the width of the sequence line before the size
                ' is appended.
                Do Until Len(HeadStr) >= Len(RowSeq)
                    HeadStr = HeadStr & "-"
                Loop
                HeadStr = HeadStr & " " & RowHP.Size & " nt."

                RetVal.WriteLine(HeadStr)

            Next

            RetVal.WriteLine()
            RetVal.WriteLine()

            Dim SeqRNA As String
            ' The map uses this hairpin's own oriented sequence, not the family span.
            SeqRNA = DNAtoRNA(Sequence())
            RetVal.WriteLine(Get_TextMap(True, , SeqRNA))

            RetVal.Close()
            Return RetVal.ToString

        End Function

        ''' <summary>
        ''' Windows must be set: a hairpin loaded with an empty Windows column fails on UBound.
        ''' </summary>
        Function WindowCount() As Integer
            Return UBound(Windows_Val) + 1
        End Function

        ''' <summary>
        ''' A sub or repeat hairpin (class not MM or RM) with a parent reports its parent's total. A
        ''' main hairpin adds each sub's own WindowCount, and SizeLimit skips subs outside the
        ''' filter limits. Example: a main hairpin with 5 windows has subs of size 60 (3 windows)
        ''' and size 200 (2 windows). MaxSize 100 gives 8; no limit gives 10.
        ''' </summary>
        Public Function WindowCountAll(SizeLimit As Boolean) As Integer
            Dim WinCnt

            If HPClass <> "MM" AndAlso HPClass <> "RM" AndAlso Not IsNothing(Parent) Then

                WinCnt = Parent.WindowCountAll(SizeLimit)

            Else

                WinCnt = WindowCount()
                If Not IsNothing(Sub_HPs) Then
                    For Each SubHP As Hairpin In Sub_HPs

                        If SizeLimit Then
                            If OwnerProperties.Filters.MinSize = 0 Then
                            ElseIf SubHP.Size < OwnerProperties.Filters.MinSize Then
                                GoTo NxtSub
                            End If
                        End If
                        If SizeLimit Then
                            If OwnerProperties.Filters.MaxSize = 0 Then
                            ElseIf SubHP.Size > OwnerProperties.Filters.MaxSize Then
                                GoTo NxtSub
                            End If
                        End If

                        WinCnt = WinCnt + SubHP.WindowCount

NxtSub:
                    Next
                End If

            End If

            Return WinCnt

        End Function

        ''' <summary>
        ''' Appends the given hairpin by reference, or a new one if none is given. Adding the same
        ''' hairpin twice lists it twice.
        ''' </summary>
        Public Function AddSubHP(Optional AddHP As Hairpin = Nothing)

            If IsNothing(Sub_HPs) Then
                ReDim Sub_HPs(0)
            Else
                ReDim Preserve Sub_HPs(UBound(Sub_HPs) + 1)
            End If

            Dim NewHairpin As Hairpin
            If Not IsNothing(AddHP) Then
                NewHairpin = AddHP
            Else
                NewHairpin = New Hairpin
            End If

            Sub_HPs(UBound(Sub_HPs)) = NewHairpin

            Return Sub_HPs(UBound(Sub_HPs))

        End Function

        ''' <summary>
        ''' Same pattern as AddSubHP, for the repeat list.
        ''' </summary>
        Function AddRepHP(Optional AddHP As Hairpin = Nothing)

            If IsNothing(Repeat_HPs) Then
                ReDim Repeat_HPs(0)
            Else
                ReDim Preserve Repeat_HPs(UBound(Repeat_HPs) + 1)
            End If

            Dim NewHairpin As Hairpin
            If Not IsNothing(AddHP) Then
                NewHairpin = AddHP
            Else
                NewHairpin = New Hairpin
            End If

            Repeat_HPs(UBound(Repeat_HPs)) = NewHairpin

            Return Repeat_HPs(UBound(Repeat_HPs))

        End Function

        ''' <summary>
        ''' Wraps once: a start past the sequence length is reduced by that length. Example: on
        ''' length 200, start 205 gives 5.
        ''' </summary>
        Function StartPos_Abs() As Integer

            If Start_Val > Len(OwnerProperties.Sequence) Then
                Return Start_Val - Len(OwnerProperties.Sequence)
            Else
                Return Start_Val
            End If

        End Function

        ''' <summary>
        ''' The end is start + size - 1, wrapped once. Example: on length 200, start 195 with size
        ''' 12 ends at 206, which gives 6.
        ''' </summary>
        Function EndPos_Abs() As Integer

            If Start_Val + Size_Val - 1 > Len(OwnerProperties.Sequence) Then
                Return Start_Val + Size_Val - 1 - Len(OwnerProperties.Sequence)
            Else
                Return Start_Val + Size_Val - 1
            End If

        End Function

        ''' <summary>
        ''' Counts the apex from the start for a direct hairpin, or back from the end for a reverse
        ''' one, then rounds it and wraps it into 1 to length. Example: a reverse hairpin with start
        ''' 195, size 12 and ApexPos 4 gives 206 - 4 + 1 = 203, which wraps to 3 on length 200.
        ''' Math.Round rounds .5 to even.
        ''' </summary>
        Function ApexPosAbs() As Single

            If Orientation = 0 Then
                ApexPosAbs = ApexPos() + StartPos - 1
            ElseIf Orientation = 1 Then
                ApexPosAbs = EndPos() - ApexPos() + 1
            End If

            ApexPosAbs = Math.Round(ApexPosAbs, 0)
            If ApexPosAbs > Len(OwnerProperties.Sequence) Then ApexPosAbs = ApexPosAbs - Len(OwnerProperties.Sequence)
            If ApexPosAbs <= 0 Then ApexPosAbs = ApexPosAbs + Len(OwnerProperties.Sequence)

        End Function

        ''' <summary>
        ''' Same mapping as ApexPosAbs, for any local position but without the wrap. Reverse uses
        ''' StartPos + Size - Pos, which equals EndPos - Pos + 1.
        ''' </summary>
        Function ToAbsolutePosition(Pos As Integer) As Integer
            Dim ApexPosAbs As Single
            If Orientation = 0 Then
                ApexPosAbs = Pos + StartPos - 1
            ElseIf Orientation = 1 Then
                ApexPosAbs = StartPos + Size() - Pos
            End If

            ApexPosAbs = Math.Round(ApexPosAbs, 0)

            Return CInt(ApexPosAbs)
        End Function

        ''' <summary>
        ''' Unwrapped end; it can exceed the sequence length for a hairpin that crosses the origin.
        ''' </summary>
        Public Overloads Function EndPos() As Integer

            Return Start_Val + Size_Val - 1

        End Function

        ''' <summary>
        ''' Stores elements 1 and 2 of TrimFoldStr as start and size, once for each length limit.
        ''' The comparison and score methods below use Mid, which rejects a start below 1, so this
        ''' must run first.
        ''' </summary>
        Sub SetCompData()

            Dim StrArr
            StrArr = TrimFoldStr(OwnerProperties.MaxRepLen)
            RepComp_Start = StrArr(1)
            RepComp_Size = StrArr(2)

            StrArr = TrimFoldStr(OwnerProperties.MaxSubLen)
            SubComp_Start = StrArr(1)
            SubComp_Size = StrArr(2)

            StrArr = TrimFoldStr(OwnerProperties.MaxScoreLen)
            Score_Start = StrArr(1)
            Score_Size = StrArr(2)

        End Sub

        Function RepComp_FoldStr() As String
            Return Mid(FoldString, RepComp_Start, RepComp_Size)
        End Function
        Function RepComp_Seq() As String
            Return Mid(Sequence(), RepComp_Start, RepComp_Size)
        End Function
        ''' <summary>
        ''' Adds the offset to the wrapped start without wrapping again.
        ''' </summary>
        Function RepComp_StartAbs() As Integer
            Return StartPos_Abs() + RepComp_Start - 1
        End Function

        Function SubComp_FoldStr() As String
            Return Mid(FoldString, SubComp_Start, SubComp_Size)
        End Function
        Function SubComp_Seq() As String
            Return Mid(Sequence(), SubComp_Start, SubComp_Size)
        End Function
        Function SubComp_StartAbs() As Integer
            Return StartPos_Abs() + SubComp_Start - 1
        End Function

        Function Score_FoldStr() As String
            Return Mid(FoldString, Score_Start, Score_Size)
        End Function
        Function Score_Seq() As String
            Return Mid(Sequence(), Score_Start, Score_Size)
        End Function
        Function Score_StartAbs() As Integer
            Return StartPos_Abs() + Score_Start - 1
        End Function
        Function Score_EndAbs() As Integer
            Return Score_StartAbs() + Score_Size - 1
        End Function

        Function Get_OrientStr()
            If Orientation = 0 Then
                Return "Direct"
            Else
                Return "Reverse"
            End If

        End Function

        Function Get_SubCount()
            If Not IsNothing(Sub_HPs) Then Return UBound(Sub_HPs) + 1
            Return 0
        End Function
        Function Get_RepCount()
            If Not IsNothing(Repeat_HPs) Then Return UBound(Repeat_HPs) + 1
            Return 0
        End Function

        ''' <summary>
        ''' Own windows plus every sub's, with no size limit and no parent delegation. Each sub
        ''' needs Windows set.
        ''' </summary>
        Function Get_RelWindCount()

            Dim RetVal As Integer

            RetVal = UBound(Windows) + 1
            If Not IsNothing(Sub_HPs) Then
                For Each SubHP As Hairpin In Sub_HPs
                    RetVal = RetVal + UBound(SubHP.Windows) + 1
                Next
            End If

            Return RetVal

        End Function

        Function Get_WindCount()

            Return UBound(Windows) + 1

        End Function

        ''' <summary>
        ''' Arrays, Parent and HPCluster are shared by reference. OwnerProperties, ParentFile, Rank,
        ''' the filter flags and the comparison offsets are not copied.
        ''' </summary>
        Function CopyTo(ByRef TargetHP As Hairpin)

            TargetHP.Name = Name
            TargetHP.Number = Number
            TargetHP.Orientation = Orientation
            TargetHP.HPClass = HPClass
            TargetHP.Parent = Parent
            TargetHP.Repeat_HPs = Repeat_HPs
            TargetHP.Sub_HPs = Sub_HPs
            TargetHP.StartPos = StartPos
            TargetHP.Size_Val = Size_Val
            TargetHP.RefScore = RefScore
            TargetHP.BasScore = BasScore
            TargetHP.Energy = Energy
            TargetHP.FoldString = FoldString

            TargetHP.Windows = Windows
            TargetHP.HPCluster = HPCluster

        End Function

        ''' <summary>
        ''' Scales the best value by the square root of RefScore and rounds to 2 places. Example:
        ''' All_BestSS 2 with RefScore 16 gives 8. ArrayHits must be set.
        ''' </summary>
        Function BestSpotIndex()
            If IsNothing(ArrayHits.All_BestSS) Then Return 0
            Return Math.Round(ArrayHits.All_BestSS * (RefScore ^ 0.5), 2)
        End Function

        ''' <summary>
        ''' Same scaling as BestSpotIndex, applied to the average value.
        ''' </summary>
        Function AverSpotIndex()
            If IsNothing(ArrayHits.All_AverSS) Then Return 0
            Return Math.Round(ArrayHits.All_AverSS * (RefScore ^ 0.5), 2)
        End Function

        ''' <summary>
        ''' Holds hit counts and best or average values; the spot index methods above read
        ''' All_BestSS and All_AverSS.
        ''' </summary>
        Public Class Class_ArrayHits

            Private DataArrHitCnts_Val() As Integer
            Public Property DataArrHitCnts As Integer()
                Get
                    Return DataArrHitCnts_Val
                End Get
                Set(value As Integer())
                    DataArrHitCnts_Val = value
                End Set
            End Property

            Private All_Cnt_Val As Integer
            Public Property All_Cnt As Integer
                Get
                    Return All_Cnt_Val
                End Get
                Set(value As Integer)
                    All_Cnt_Val = value
                End Set
            End Property

            Private All_SpotCnt_Val As Integer
            Public Property All_SpotCnt As Integer
                Get
                    Return All_SpotCnt_Val
                End Get
                Set(value As Integer)
                    All_SpotCnt_Val = value
                End Set
            End Property

            Private All_BestSR_Val As Integer
            Public Property All_BestSR As Integer
                Get
                    Return All_BestSR_Val
                End Get
                Set(value As Integer)
                    All_BestSR_Val = value
                End Set
            End Property

            Private All_BestSS_Val As Single
            Public Property All_BestSS As Single
                Get
                    Return All_BestSS_Val
                End Get
                Set(value As Single)
                    All_BestSS_Val = value
                End Set

            End Property

            Private All_AverSR_Val As Integer
            Public Property All_AverSR As Integer
                Get
                    Return All_AverSR_Val
                End Get
                Set(value As Integer)
                    All_AverSR_Val = value
                End Set
            End Property

            Private All_BestSI_Val As Single
            Public Property All_BestSI As Single
                Get
                    Return All_BestSI_Val
                End Get
                Set(value As Single)
                    All_BestSI_Val = value
                End Set
            End Property


            Private All_AverSI_Val As Single
            Public Property All_AverSI As Single
                Get
                    Return All_AverSI_Val
                End Get
                Set(value As Single)
                    All_AverSI_Val = value
                End Set
            End Property


            Private All_AverSS_Val As Single
            Public Property All_AverSS As Single
                Get
                    Return All_AverSS_Val
                End Get
                Set(value As Single)
                    All_AverSS_Val = value
                End Set
            End Property

            Private Ind_SpotCnt_Val() As Integer
            Public Property Ind_SpotCnt As Integer()
                Get
                    Return Ind_SpotCnt_Val
                End Get
                Set(value As Integer())
                    Ind_SpotCnt_Val = value
                End Set
            End Property

            Private Ind_BestSR_Val() As Integer
            Public Property Ind_BestSR As Integer()
                Get
                    Return Ind_BestSR_Val
                End Get
                Set(value As Integer())
                    Ind_BestSR_Val = value
                End Set
            End Property

            Private Ind_BestSS_Val() As Single
            Public Property Ind_BestSS As Single()
                Get
                    Return Ind_BestSS_Val
                End Get
                Set(value As Single())
                    Ind_BestSS_Val = value
                End Set
            End Property

        End Class

    End Class

    ''' <summary>
    ''' Filter limits in which 0 means no limit and Orientation 2 means both. The three flags select
    ''' the main, repeat and sub classes.
    ''' </summary>
    Public Class HairpinFilter

        Public MainHPs As Boolean = True
        Public RepHPs As Boolean = False
        Public SubHPs As Boolean = False

        Private Orientation_Val As Byte = 2
        Private MinSize_Val As Integer = 0
        Private MaxSize_Val As Integer = 0
        Private MinRScore_Val As Integer = 0
        Private MinBScore_Val As Integer = 0
        Private MinWinCnt_Val As Integer = 0

        Public Property Orientation()
            Get
                Return Orientation_Val
            End Get
            Set(value)
                ' Accepts 0, 1 or 2. IsNumeric guards the 0 case, because Val of non-numeric text
                ' is also 0; "abc" falls back to 2.
                If (IsNumeric(value) AndAlso Val(value) = 0) Or Val(value) = 1 Or Val(value) = 2 Then
                    Orientation_Val = value
                Else
                    Orientation_Val = 2
                End If
            End Set
        End Property

        Public Property MinSize() As Object
            Get
                Return MinSize_Val
            End Get
            Set(value As Object)

                ' Only positive numbers are kept. Anything else stores Nothing, which is 0 for an
                ' Integer and so means no limit. The other limit setters follow the same rule.
                If IsNumeric(value) AndAlso Val(value) > 0 Then
                    MinSize_Val = value
                Else
                    MinSize_Val = Nothing
                End If

            End Set
        End Property

        Public Property MaxSize() As Object
            Get
                Return MaxSize_Val
            End Get
            Set(value As Object)

                If IsNumeric(value) AndAlso Val(value) > 0 Then
                    MaxSize_Val = value
                Else
                    MaxSize_Val = Nothing
                End If

            End Set
        End Property

        Public Property MinRScore() As Object
            Get
                Return MinRScore_Val
            End Get
            Set(value As Object)

                If IsNumeric(value) AndAlso Val(value) > 0 Then
                    MinRScore_Val = value
                Else
                    MinRScore_Val = Nothing
                End If

            End Set
        End Property

        Public Property MinBScore() As Object
            Get
                Return MinBScore_Val
            End Get
            Set(value As Object)

                If IsNumeric(value) AndAlso Val(value) > 0 Then
                    MinBScore_Val = value
                Else
                    MinBScore_Val = Nothing
                End If

            End Set
        End Property

        Public Property MinWinCnt() As Object
            Get
                Return MinWinCnt_Val
            End Get
            Set(value As Object)

                If IsNumeric(value) AndAlso Val(value) > 0 Then
                    MinWinCnt_Val = value
                Else
                    MinWinCnt_Val = Nothing
                End If

            End Set
        End Property

        ''' <summary>
        ''' Resets the same defaults as the field initialisers.
        ''' </summary>
        Sub New()

            MainHPs = True
            RepHPs = False
            SubHPs = False

            Orientation_Val = 2
            MinSize_Val = Nothing
            MaxSize_Val = Nothing
            MinRScore_Val = Nothing
            MinBScore_Val = Nothing
            MinWinCnt_Val = Nothing
        End Sub

        ''' <summary>
        ''' Returns True when the hairpin passes every set limit. For the class check, "RM" needs
        ''' repeats allowed; other classes are checked by their second letter, so "MM" needs main
        ''' and "MS" needs sub hairpins. An unclassified hairpin, with an empty class, never passes.
        ''' </summary>
        Public Function FilterHP(ByVal HP As Hairpin) As Boolean

            ' Orientation is untyped, so these comparisons convert at run time.
            If Orientation <> 2 Then
                If HP.Orientation <> Orientation Then Return False
            End If

            If HP.HPClass = "RM" Then
                If InStr(ClassStr(), "R", CompareMethod.Text) = 0 Then Return False
            Else
                If HP.HPClass = "" OrElse InStr(ClassStr(), Mid(HP.HPClass, 2), CompareMethod.Text) = 0 Then Return False
            End If

            If MinSize <> 0 Then
                If HP.Size < MinSize Then Return False
            End If
            If MaxSize <> 0 Then
                If HP.Size > MaxSize Then Return False
            End If
            If MinRScore <> 0 Then
                If HP.RefScore < MinRScore Then Return False
            End If
            If MinBScore <> 0 Then
                If HP.BasScore < MinBScore Then Return False
            End If
            If MinWinCnt <> 0 Then
                ' Uses the size-limited family count, so a sub hairpin is judged by its parent's
                ' total.
                If HP.WindowCountAll(True) < MinWinCnt Then Return False
            End If

            Return True

        End Function

        ''' <summary>
        ''' Example: with main and sub allowed, the result is "MS".
        ''' </summary>
        Function ClassStr() As String

            Dim RetVal As String = ""
            If MainHPs Then RetVal = "M"
            If RepHPs Then RetVal = RetVal & "R"
            If SubHPs Then RetVal = RetVal & "S"
            Return RetVal

        End Function

        ''' <summary>
        ''' Reads the eight values ToString writes, in the same order; any other count leaves the
        ''' filter unchanged. Numeric limits pass through the property setters, so 0 or a negative
        ''' value becomes no limit. Example: "0, 100, 5, 0, 3, True, False, True".
        ''' </summary>
        Sub FromString(FiltLine As String)

            Dim SettArr() As String = Split(FiltLine, ", ")

            If UBound(SettArr) <> 7 Then Exit Sub

            MinSize = Val(SettArr(0))
            MaxSize = Val(SettArr(1))
            MinRScore = Val(SettArr(2))
            MinBScore = Val(SettArr(3))
            MinWinCnt = Val(SettArr(4))

            ' Flags are read as numbers or as "True"; any non-zero value or "True" allows the class.
            MainHPs = Val(SettArr(5)) <> 0 OrElse SettArr(5) = "True"
            RepHPs = Val(SettArr(6)) <> 0 OrElse SettArr(6) = "True"
            SubHPs = Val(SettArr(7)) <> 0 OrElse SettArr(7) = "True"

        End Sub

        Public Overrides Function ToString() As String

            ' Booleans are written as True or False, which FromString accepts.
            Return MinSize & ", " & MaxSize & ", " & MinRScore & ", " & MinBScore & ", " & MinWinCnt & ", " _
                & MainHPs & ", " & RepHPs & ", " & SubHPs

        End Function

        ''' <summary>
        ''' Unknown types return Nothing, which ToText compares as 0 and shows as "Any".
        ''' </summary>
        Private Function GetValue(ByVal ValTyp As ValueType) As Object

            If ValTyp = ValueType.ClassStr Then
                Return ClassStr()
            ElseIf ValTyp = ValueType.MinSize Then
                Return MinSize
            ElseIf ValTyp = ValueType.MaxSize Then
                Return MaxSize
            ElseIf ValTyp = ValueType.MinRScore Then
                Return MinRScore
            ElseIf ValTyp = ValueType.MinBScore Then
                Return MinBScore
            ElseIf ValTyp = ValueType.MinWinCnt Then
                Return MinWinCnt
            Else
                Return Nothing
            End If

        End Function

        Public Function ToText(ByVal VType As ValueType) As String

            ' Example: with main and sub allowed, the text is "Main-, Sub-Hairpins"; with none
            ' allowed it is "Hairpins".
            If VType = ValueType.ClassStr Then
                ToText = ""
                If InStr(ClassStr(), "M") > 0 Then ToText = "Main-"
                If InStr(ClassStr(), "R") > 0 Then
                    If ToText <> "" Then ToText = ToText & ", "
                    ToText = ToText & "Rep-"
                End If
                If InStr(ClassStr(), "S") > 0 Then
                    If ToText <> "" Then ToText = ToText & ", "
                    ToText = ToText & "Sub-"
                End If
                ToText = ToText & "Hairpins"

            Else
                If GetValue(VType) = 0 Then
                    Return "Any"
                Else
                    Return GetValue(VType).ToString

                End If
            End If

        End Function

        Public Enum ValueType
            ClassStr
            MinSize
            MaxSize
            MinRScore
            MinBScore
            MinWinCnt
        End Enum

    End Class

End Class 'End RensaTraFile Class
