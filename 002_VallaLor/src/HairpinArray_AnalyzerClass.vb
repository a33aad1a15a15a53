''' <summary>
''' Reads a tab-delimited microarray results file into a tree of hairpins, oligo types, oligos and
''' spots, scores each hairpin from its specific probes after control correction, and writes a
''' ranked tab-delimited report. Process runs Read, Score and Write in that order, and each step
''' needs the state left by the one before. Read fills Hairpins. Score averages and corrects the
''' hairpins, then sorts Hairpins by descending score. Write reports that shared state, including
''' the background medians set during scoring. ArrayHairpin owns an OligoSet of seven OligoType
''' groups, each holding Oligo replicates made of OligoSpot rows, and averages are built upward from
''' spots to oligos to types.
''' </summary>
Public Class HairpinArray_AnalyzerClass
    ''' <summary>
    ''' 1-based line number of the column-header row. Read skips HeaderLine - 1 lines before reading
    ''' it, so 0 or 1 skips nothing.
    ''' </summary>
    Public HeaderLine As Integer
    ''' <summary>
    ''' When True, the header row is also parsed as the first data row. When False, Read reads one
    ''' more line before it starts parsing spots.
    ''' </summary>
    Public HeaderContainsData As Boolean = False
    ''' <summary>
    ''' Path of the tab-delimited file that Read parses; only its file name goes into the report.
    ''' </summary>
    Public ResultsFile As String

    ''' <summary>
    ''' Zero-based column indexes into each tab-split row. Read abandons the file if the name or
    ''' Channel1 column lies beyond the width of the header row.
    ''' </summary>
    Public OligoName_Tab As Integer
    Public Channel1_Tab As Integer
    ''' <summary>
    ''' A negative value means there is no second channel: Channel2 stays 0 on every spot and
    ''' Channel2_ID is written as empty.
    ''' </summary>
    Public Channel2_Tab As Integer = -1
    ''' <summary>
    ''' Columns whose cell, when not exactly "0", marks a spot as manually flagged. Negative entries
    ''' are skipped.
    ''' </summary>
    Public Flag_Tabs() As Integer

    ''' <summary>
    ''' Selects what every Score in the tree is computed from: a single channel, or the ratio of the
    ''' two channels, where a zero denominator gives 0.
    ''' </summary>
    Public ScoreMode As ScoreType
    Public Hairpins() As ArrayHairpin

    ''' <summary>
    ''' Column titles copied from the header row by Read and echoed into the report.
    ''' </summary>
    Public OligoName_ID As String
    Public Channel1_ID As String
    Public Channel2_ID As String

    ''' <summary>
    ''' Choose which control oligo types feed the background median and the per-hairpin correction
    ''' in CalculateScores.
    ''' </summary>
    Public UseScrambled As Boolean = True
    Public UseMismatched As Boolean = True
    Public UseFlanking As Boolean = True
    ''' <summary>
    ''' Mode passed to Mathematical.Average when several spots or oligos are combined. The
    ''' background calculation passes Median instead and ignores this setting.
    ''' </summary>
    Public Averaging As AverageType

    ''' <summary>
    ''' Channel 1 and channel 2 medians across every valid, enabled control type, set by
    ''' CalculateScores. Each is 1 when no control has a valid spot.
    ''' </summary>
    Public Ch1_Background As Decimal
    Public Ch2_Background As Decimal

    ''' <summary>
    ''' Matched by the Select Case blocks in every averaging method; any other value matches no
    ''' Case, so no score is assigned.
    ''' </summary>
    Enum ScoreType
        Channel1 = 0
        Channel2 = 1
        Channel1_by_Channel2 = 2
        Channel2_by_Channel1 = 3
    End Enum

    Enum AverageType
        Mean = 0
        Median = 1
        Mode = 2
    End Enum

    ''' <summary>
    ''' Number of hairpins read. This is 0 before Read, or when the file gave none, because Hairpins
    ''' stays Nothing until the first AddHairpin.
    ''' </summary>
    Public Function HairpinCount() As Integer
        If IsNothing(Hairpins) Then Return 0
        Return Hairpins.Length
    End Function

    ''' <summary>
    ''' Creates a hairpin bound to this analyzer and appends it. It returns the new hairpin so Read
    ''' can add its first spot straight away.
    ''' </summary>
    Public Function AddHairpin(ByVal HairpinName As String)
        Dim AHairpin As New ArrayHairpin(Me, HairpinName)
        Return AddHairpin(AHairpin)
    End Function

    Public Function AddHairpin(ByVal AHairpin As ArrayHairpin)
        ' Setting the upper bound to the old count grows the array by exactly one, e.g. 3 hairpins
        ' become 4, and HairpinCount - 1 then names the new last slot. There is no duplicate
        ' check; Read keeps names unique through its own HairpinNames list.
        ReDim Preserve Hairpins(HairpinCount)
        Hairpins(HairpinCount - 1) = AHairpin
        Return AHairpin
    End Function

    ''' <summary>
    ''' Makes two passes over the hairpins. The first averages each oligo type and collects the
    ''' channel values of enabled controls into the background lists. The second uses the resulting
    ''' medians, plus each hairpin's strongest control, to correct its specific 5p and 3p values and
    ''' derive Score5p and Score3p. The second pass reads the Channel1 and Channel2 fields that the
    ''' first pass fills.
    ''' </summary>
    Public Sub CalculateScores(Optional ByVal FPR As Form_ProgReport = Nothing)
        If HairpinCount() > 0 Then
            Dim val As Integer
            Dim pctg As Integer

            Dim tHairpinCount As Integer = HairpinCount()

            Dim Scramble5p(), Specific5p(), Scramble3p(), Specific3p() As Decimal

            Dim SpotCount As Integer = 0
            Dim SpecificCount As Integer = 0

            ' AverageChannels must run before ValidSpotCount is read, because the counts it sums
            ' are set only by Oligo.AverageChannels.
            For Each tHairpin As ArrayHairpin In Hairpins
                tHairpin.Oligos.Specific_5p.AverageChannels(Me)
                tHairpin.Oligos.Specific_3p.AverageChannels(Me)

                ' Each specific type with a valid spot adds one entry to both Specific5p and
                ' Specific3p. The two lists grow in step, so index i holds both channels of the
                ' same probe.
                If tHairpin.Oligos.Specific_5p.ValidSpotCount > 0 Then
                    SpecificCount += 1
                    ReDim Preserve Specific5p(SpecificCount - 1)
                    ReDim Preserve Specific3p(SpecificCount - 1)
                    Specific5p(SpecificCount - 1) = tHairpin.Oligos.Specific_5p.Channel1
                    Specific3p(SpecificCount - 1) = tHairpin.Oligos.Specific_5p.Channel2
                End If

                If tHairpin.Oligos.Specific_3p.ValidSpotCount > 0 Then
                    SpecificCount += 1
                    ReDim Preserve Specific5p(SpecificCount - 1)
                    ReDim Preserve Specific3p(SpecificCount - 1)
                    Specific5p(SpecificCount - 1) = tHairpin.Oligos.Specific_3p.Channel1
                    Specific3p(SpecificCount - 1) = tHairpin.Oligos.Specific_3p.Channel2
                End If

                ' Control types are averaged only when enabled, so a disabled type keeps whatever
                ' channel values it last held. Despite their names, Scramble5p collects channel 1
                ' and Scramble3p collects channel 2 for every control kind: scrambled, mismatched
                ' and flanking alike.
                If UseScrambled Then
                    tHairpin.Oligos.Scramble_5p.AverageChannels(Me)
                    tHairpin.Oligos.Scramble_3p.AverageChannels(Me)

                    If tHairpin.Oligos.Scramble_5p.ValidSpotCount > 0 Then
                        SpotCount += 1
                        ReDim Preserve Scramble5p(SpotCount - 1)
                        ReDim Preserve Scramble3p(SpotCount - 1)
                        Scramble5p(SpotCount - 1) = tHairpin.Oligos.Scramble_5p.Channel1
                        Scramble3p(SpotCount - 1) = tHairpin.Oligos.Scramble_5p.Channel2
                    End If

                    If tHairpin.Oligos.Scramble_3p.ValidSpotCount > 0 Then
                        SpotCount += 1
                        ReDim Preserve Scramble5p(SpotCount - 1)
                        ReDim Preserve Scramble3p(SpotCount - 1)
                        Scramble5p(SpotCount - 1) = tHairpin.Oligos.Scramble_3p.Channel1
                        Scramble3p(SpotCount - 1) = tHairpin.Oligos.Scramble_3p.Channel2
                    End If
                End If

                If UseMismatched Then
                    tHairpin.Oligos.Mismatch_5p.AverageChannels(Me)
                    tHairpin.Oligos.Mismatch_3p.AverageChannels(Me)

                    If tHairpin.Oligos.Mismatch_5p.ValidSpotCount > 0 Then
                        SpotCount += 1
                        ReDim Preserve Scramble5p(SpotCount - 1)
                        ReDim Preserve Scramble3p(SpotCount - 1)
                        Scramble5p(SpotCount - 1) = tHairpin.Oligos.Mismatch_5p.Channel1
                        Scramble3p(SpotCount - 1) = tHairpin.Oligos.Mismatch_5p.Channel2
                    End If

                    If tHairpin.Oligos.Mismatch_3p.ValidSpotCount > 0 Then
                        SpotCount += 1
                        ReDim Preserve Scramble5p(SpotCount - 1)
                        ReDim Preserve Scramble3p(SpotCount - 1)
                        Scramble5p(SpotCount - 1) = tHairpin.Oligos.Mismatch_3p.Channel1
                        Scramble3p(SpotCount - 1) = tHairpin.Oligos.Mismatch_3p.Channel2
                    End If
                End If

                ' Flanking is a single type, so it adds at most one entry per hairpin, against up
                ' to two each for scrambled and mismatched.
                If UseFlanking Then
                    tHairpin.Oligos.Flanking.AverageChannels(Me)

                    If tHairpin.Oligos.Flanking.ValidSpotCount > 0 Then
                        SpotCount += 1
                        ReDim Preserve Scramble5p(SpotCount - 1)
                        ReDim Preserve Scramble3p(SpotCount - 1)
                        Scramble5p(SpotCount - 1) = tHairpin.Oligos.Flanking.Channel1
                        Scramble3p(SpotCount - 1) = tHairpin.Oligos.Flanking.Channel2
                    End If
                End If

                ' Progress is recomputed for each hairpin, but the form and DoEvents are touched
                ' only when the rounded percentage rises. With 250 hairpins, hairpin 1 gives
                ' CInt(0.4) = 0 and no update, while hairpin 2 gives 1%.
                If Not IsNothing(FPR) Then
                    val += 1
                    pctg = CInt(val / tHairpinCount * 100)
                    If pctg > FPR.ProgressBar1.Value Then
                        FPR.ProgressBar1.Value() = pctg
                        FPR.Label_Progress.Text = pctg & "% complete"
                        FPR.Label_Message.Text = "Analyzing Spots, Hairpin " & val & " of " & tHairpinCount & "..."

                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If
            Next

            ' Resets the bar so the scoring pass reports its percentage starting again from 0.
            If Not IsNothing(FPR) Then
                val = 0
                pctg = 0

                FPR.ProgressBar1.Value() = 0
                FPR.Label_Progress.Text = "0% complete"
                FPR.Label_Message.Text = "Scoring Hairpins..."

                System.Windows.Forms.Application.DoEvents()
            End If

            ' Both lists stay Nothing until the first valid control is found, because they are
            ' dimensioned only on that first entry. Without any control, the background is set to
            ' 1; otherwise it is the median computed by Mathematical.Average.
            If IsNothing(Scramble5p) Then
                Ch1_Background = 1
            Else
                Ch1_Background = Mathematical.Average(Scramble5p, Mathematical.AverageType.Median)
            End If

            If IsNothing(Scramble3p) Then
                Ch2_Background = 1
            Else
                Ch2_Background = Mathematical.Average(Scramble3p, Mathematical.AverageType.Median)
            End If

            ' ScrambleAvg5p and ScrambleAvg3p end up as the largest channel 1 and channel 2 among
            ' Scramble_5p, Mismatch_5p and Flanking. ActualVal and BackVal hold the same maxima
            ' for Scramble_3p, Mismatch_3p and Flanking.
            Dim ScrambleAvg5p, ScrambleAvg3p, ActualVal, BackVal, CorrectedVal, DiffVal As Double

            val = 0
            For Each tHairpin As ArrayHairpin In Hairpins
                'Take the highest values of the control oligos
                ScrambleAvg5p = 0
                ' Starting from 0 means a control averaging 0 or below never raises the maximum. A
                ' hairpin with every control type disabled leaves all four values at 0, and no
                ' correction beyond the background applies.
                ScrambleAvg3p = 0

                ActualVal = 0
                BackVal = 0

                If UseScrambled Then
                    If tHairpin.Oligos.Scramble_5p.Channel1 > ScrambleAvg5p Then
                        ScrambleAvg5p = tHairpin.Oligos.Scramble_5p.Channel1
                    End If

                    If tHairpin.Oligos.Scramble_5p.Channel2 > ScrambleAvg3p Then
                        ScrambleAvg3p = tHairpin.Oligos.Scramble_5p.Channel2
                    End If

                    If tHairpin.Oligos.Scramble_3p.Channel1 > ActualVal Then
                        ActualVal = tHairpin.Oligos.Scramble_3p.Channel1
                    End If

                    If tHairpin.Oligos.Scramble_3p.Channel2 > BackVal Then
                        BackVal = tHairpin.Oligos.Scramble_3p.Channel2
                    End If
                End If

                If UseMismatched Then
                    If tHairpin.Oligos.Mismatch_5p.Channel1 > ScrambleAvg5p Then
                        ScrambleAvg5p = tHairpin.Oligos.Mismatch_5p.Channel1
                    End If

                    If tHairpin.Oligos.Mismatch_5p.Channel2 > ScrambleAvg3p Then
                        ScrambleAvg3p = tHairpin.Oligos.Mismatch_5p.Channel2
                    End If

                    If tHairpin.Oligos.Mismatch_3p.Channel1 > ActualVal Then
                        ActualVal = tHairpin.Oligos.Mismatch_3p.Channel1
                    End If

                    If tHairpin.Oligos.Mismatch_3p.Channel2 > BackVal Then
                        BackVal = tHairpin.Oligos.Mismatch_3p.Channel2
                    End If
                End If

                ' Flanking feeds both sides, so it can set the maximum for the 5p correction and
                ' the 3p correction alike.
                If UseFlanking Then
                    If tHairpin.Oligos.Flanking.Channel1 > ScrambleAvg5p Then
                        ScrambleAvg5p = tHairpin.Oligos.Flanking.Channel1
                    End If

                    If tHairpin.Oligos.Flanking.Channel2 > ScrambleAvg3p Then
                        ScrambleAvg3p = tHairpin.Oligos.Flanking.Channel2
                    End If

                    If tHairpin.Oligos.Flanking.Channel1 > ActualVal Then
                        ActualVal = tHairpin.Oligos.Flanking.Channel1
                    End If

                    If tHairpin.Oligos.Flanking.Channel2 > BackVal Then
                        BackVal = tHairpin.Oligos.Flanking.Channel2
                    End If
                End If

                ' The specific value's excess over background is reduced by the strongest
                ' control's excess over background, floored at 0, and background is then added
                ' back. E.g. with background 100, specific 500 and control 250: 400 - 150 = 250,
                ' giving 350. With control 700 the excess floors to 0 and the result is 100. A
                ' specific value at or below background stays raw, and a control at or below
                ' background leaves the value unchanged.
                tHairpin.Oligos.Ch1_5p = tHairpin.Oligos.Specific_5p.Channel1
                If tHairpin.Oligos.Ch1_5p > Ch1_Background Then
                    CorrectedVal = tHairpin.Oligos.Ch1_5p - CDbl(Ch1_Background)

                    If ScrambleAvg5p > Ch1_Background Then
                        DiffVal = ScrambleAvg5p - CDbl(Ch1_Background)
                        CorrectedVal -= DiffVal

                        If CorrectedVal < 0 Then CorrectedVal = 0
                    End If

                    tHairpin.Oligos.Ch1_5p = CDbl(Ch1_Background) + CorrectedVal
                End If

                ' Same correction for the 3p probe on channel 1, using the 3p-side control maximum
                ' held in ActualVal.
                tHairpin.Oligos.Ch1_3p = tHairpin.Oligos.Specific_3p.Channel1
                If tHairpin.Oligos.Ch1_3p > Ch1_Background Then
                    CorrectedVal = tHairpin.Oligos.Ch1_3p - CDbl(Ch1_Background)

                    If ActualVal > Ch1_Background Then
                        DiffVal = ActualVal - CDbl(Ch1_Background)
                        CorrectedVal -= DiffVal

                        If CorrectedVal < 0 Then CorrectedVal = 0
                    End If

                    tHairpin.Oligos.Ch1_3p = CDbl(Ch1_Background) + CorrectedVal
                End If

                ' Channel 2 uses the channel 2 background and maxima. When no second channel was
                ' read, every Channel2 is 0, so these values stay 0.
                tHairpin.Oligos.Ch2_5p = tHairpin.Oligos.Specific_5p.Channel2
                If tHairpin.Oligos.Ch2_5p > Ch2_Background Then
                    CorrectedVal = tHairpin.Oligos.Ch2_5p - CDbl(Ch2_Background)

                    If ScrambleAvg3p > Ch2_Background Then
                        DiffVal = ScrambleAvg3p - CDbl(Ch2_Background)
                        CorrectedVal -= DiffVal

                        If CorrectedVal < 0 Then CorrectedVal = 0
                    End If

                    tHairpin.Oligos.Ch2_5p = CDbl(Ch2_Background) + CorrectedVal
                End If

                tHairpin.Oligos.Ch2_3p = tHairpin.Oligos.Specific_3p.Channel2
                If tHairpin.Oligos.Ch2_3p > Ch2_Background Then
                    CorrectedVal = tHairpin.Oligos.Ch2_3p - CDbl(Ch2_Background)

                    If BackVal > Ch2_Background Then
                        DiffVal = BackVal - CDbl(Ch2_Background)
                        CorrectedVal -= DiffVal

                        If CorrectedVal < 0 Then CorrectedVal = 0
                    End If

                    tHairpin.Oligos.Ch2_3p = CDbl(Ch2_Background) + CorrectedVal
                End If

                ' Ratio modes give 0 instead of dividing by zero; e.g. Channel1_by_Channel2 with
                ' Ch1_5p 350 and Ch2_5p 175 gives Score5p 2. The hairpin's overall Score is then
                ' the larger of Score5p and Score3p.
                Select Case ScoreMode
                    Case ScoreType.Channel1
                        tHairpin.Oligos.Score5p = tHairpin.Oligos.Ch1_5p
                        tHairpin.Oligos.Score3p = tHairpin.Oligos.Ch1_3p
                    Case ScoreType.Channel2
                        tHairpin.Oligos.Score5p = tHairpin.Oligos.Ch2_5p
                        tHairpin.Oligos.Score3p = tHairpin.Oligos.Ch2_3p
                    Case ScoreType.Channel1_by_Channel2
                        If tHairpin.Oligos.Ch2_5p <> 0 Then
                            tHairpin.Oligos.Score5p = tHairpin.Oligos.Ch1_5p / tHairpin.Oligos.Ch2_5p
                        Else
                            tHairpin.Oligos.Score5p = 0
                        End If

                        If tHairpin.Oligos.Ch2_3p <> 0 Then
                            tHairpin.Oligos.Score3p = tHairpin.Oligos.Ch1_3p / tHairpin.Oligos.Ch2_3p
                        Else
                            tHairpin.Oligos.Score3p = 0
                        End If
                    Case ScoreType.Channel2_by_Channel1
                        If tHairpin.Oligos.Ch1_5p <> 0 Then
                            tHairpin.Oligos.Score5p = tHairpin.Oligos.Ch2_5p / tHairpin.Oligos.Ch1_5p
                        Else
                            tHairpin.Oligos.Score5p = 0
                        End If

                        If tHairpin.Oligos.Ch1_3p <> 0 Then
                            tHairpin.Oligos.Score3p = tHairpin.Oligos.Ch2_3p / tHairpin.Oligos.Ch1_3p
                        Else
                            tHairpin.Oligos.Score3p = 0
                        End If
                End Select

                If Not IsNothing(FPR) Then
                    val += 1
                    pctg = CInt(val / tHairpinCount * 100)
                    If pctg > FPR.ProgressBar1.Value Then
                        FPR.ProgressBar1.Value() = pctg
                        FPR.Label_Progress.Text = pctg & "% complete"
                        FPR.Label_Message.Text = "Scoring Hairpin " & val & " of " & tHairpinCount & "..."

                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Label for the report header. The function declares no return type, and a ScoreMode outside
    ''' the four members returns Nothing.
    ''' </summary>
    Public Function ScoreTypeString()
        If ScoreMode = ScoreType.Channel1 Then
            Return "Channel1"
        ElseIf ScoreMode = ScoreType.Channel2 Then
            Return "Channel2"
        ElseIf ScoreMode = ScoreType.Channel1_by_Channel2 Then
            Return "Channel1/Channel2"
        ElseIf ScoreMode = ScoreType.Channel2_by_Channel1 Then
            Return "Channel2/Channel1"
        End If
    End Function

    ''' <summary>
    ''' Counts oligos over all seven types of every hairpin, disabled control types included. The
    ''' inner loop adds one per oligo, which totals the same as adding tCount.
    ''' </summary>
    Public Function OligoCount() As Integer
        Dim Count As Integer
        Dim tHairpinCount As Integer = HairpinCount()

        For h As Integer = 1 To tHairpinCount
            Dim Hairpin As ArrayHairpin = Hairpins(h - 1)

            For Each OType As OligoType In Hairpin.Oligos.OligoTypes()
                Dim tCount As Integer = OType.OligoCount()

                For o As Integer = 1 To tCount
                    Count += 1
                Next
            Next
        Next

        Return Count
    End Function

    ''' <summary>
    ''' Counts every spot row loaded, flagged or not, by walking hairpin, type, oligo and spot.
    ''' </summary>
    Public Function SpotCount() As Integer
        Dim tCount1, tCount2, Count As Integer
        Dim tHairpinCount As Integer = HairpinCount()

        For h As Integer = 1 To tHairpinCount
            Dim Hairpin As ArrayHairpin = Hairpins(h - 1)

            For Each OType As OligoType In Hairpin.Oligos.OligoTypes()
                tCount1 = OType.OligoCount()

                For o As Integer = 1 To tCount1
                    tCount2 = OType.Oligos(o - 1).SpotCount()

                    For s As Integer = 1 To tCount2
                        Count += 1
                    Next
                Next
            Next
        Next

        Return Count
    End Function

    ''' <summary>
    ''' Same walk as SpotCount, but counts only spots whose Flagged returns True, meaning at least
    ''' one of the three flag fields is set.
    ''' </summary>
    Public Function FlaggedSpotCount() As Integer
        Dim tCount1, tCount2, Count As Integer
        Dim tHairpinCount As Integer = HairpinCount()

        For h As Integer = 1 To tHairpinCount
            Dim Hairpin As ArrayHairpin = Hairpins(h - 1)

            For Each OType As OligoType In Hairpin.Oligos.OligoTypes()
                tCount1 = OType.OligoCount()

                For o As Integer = 1 To tCount1
                    tCount2 = OType.Oligos(o - 1).SpotCount()

                    For s As Integer = 1 To tCount2
                        If OType.Oligos(o - 1).Spots(s - 1).Flagged Then
                            Count += 1
                        End If
                    Next
                Next
            Next
        Next

        Return Count
    End Function

    ''' <summary>
    ''' Runs the whole pipeline behind a progress window: Read, then Score, then Write. The bar is
    ''' hidden while reading and writing because only scoring reports percentages.
    ''' </summary>
    Public Sub Process(ByVal SaveFilePath As String, Optional ByVal Details As Boolean = False)
        Dim FPR As New Form_ProgReport
        FPR.Text = "Microarray Analysis"
        FPR.ProgressBar1.Visible = False
        FPR.ProgressBar1.Value() = 0
        FPR.Label_Progress.Visible = False
        FPR.Label_Message.Text = "Reading File...Please Wait"

        FPR.Show()

        ' DoEvents lets the form paint before the blocking read starts on the same thread.
        System.Windows.Forms.Application.DoEvents()

        Read()


        FPR.ProgressBar1.Visible = True
        FPR.Label_Progress.Text = "0% complete"
        FPR.Label_Progress.Visible = True
        FPR.Label_Message.Text = "Analyzing..."

        System.Windows.Forms.Application.DoEvents()

        Score(FPR)


        FPR.ProgressBar1.Visible = False
        FPR.Label_Progress.Visible = False
        FPR.Label_Message.Text = "Writing Results..."

        System.Windows.Forms.Application.DoEvents()

        Write(SaveFilePath, Details)

        FPR.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds Hairpins from ResultsFile. The result is Nothing in each of these cases, so
    ''' HairpinCount returns 0 and scoring does nothing: a missing file; a file shorter than
    ''' HeaderLine; or a name, Channel1 or Channel2 column beyond the width of the header row.
    ''' </summary>
    Public Sub Read()
        ' Cleared first so a second Read never mixes in hairpins from an earlier file.
        Hairpins = Nothing

        If System.IO.File.Exists(ResultsFile) Then
            Dim Hairpin As ArrayHairpin
            Dim Reader As New System.IO.StreamReader(ResultsFile)

            'Skip lines until headerline
            For l As Integer = 1 To HeaderLine - 1
                If Reader.EndOfStream Then
                    Reader.Close()
                    Exit Sub
                Else
                    Reader.ReadLine()
                End If
            Next

            ' The header row supplies the column titles and sets the width used to validate the
            ' configured indexes.
            Dim Dataline As String = Reader.ReadLine
            Dim DataArr() As String = Split(Dataline, vbTab)

            If OligoName_Tab < 0 OrElse OligoName_Tab > DataArr.Length - 1 Then
                Reader.Close()
                Exit Sub
            End If

            If Channel1_Tab < 0 OrElse Channel1_Tab > DataArr.Length - 1 Then
                Reader.Close()
                Exit Sub
            End If

            If Channel2_Tab >= 0 Then
                If Channel2_Tab > DataArr.Length - 1 Then
                    Reader.Close()
                    Exit Sub
                End If
            End If

            OligoName_ID = DataArr(OligoName_Tab)
            Channel1_ID = DataArr(Channel1_Tab)

            If Channel2_Tab >= 0 Then
                Channel2_ID = DataArr(Channel2_Tab)
            Else
                Channel2_ID = ""
            End If

            ' When HeaderContainsData is True, the header row itself is the first row handed to
            ' NewFromDataArray.
            If HeaderContainsData = False Then
                Dataline = Reader.ReadLine()
                DataArr = Split(Dataline, vbTab)
            End If

            Dim Spot As OligoSpot
            Dim HPName As String
            Dim HairpinNames() As String
            ' HairpinNames is kept parallel to Hairpins, so the index found by Array.IndexOf is
            ' also the hairpin's index in Hairpins.
            Dim HPIndex As Integer

            Do
                ' Rows that are not usable probe rows come back as Nothing and are skipped without
                ' ending the loop.
                Spot = OligoSpot.NewFromDataArray(DataArr, OligoName_Tab, Channel1_Tab, Channel2_Tab, Flag_Tabs)

                If Not IsNothing(Spot) Then
                    ' The hairpin key is the spot name up to the first underscore, so
                    ' "MR12_5pSc_R2" goes to hairpin "MR12".
                    HPName = Spot.HairpinName()
                    HPIndex = -1
                    If Not IsNothing(HairpinNames) Then
                        HPIndex = Array.IndexOf(HairpinNames, HPName)
                    End If

                    If HPIndex >= 0 Then
                        Hairpin = Hairpins(HPIndex)
                    Else
                        Hairpin = AddHairpin(HPName)

                        ReDim Preserve HairpinNames(HairpinCount() - 1)
                        HairpinNames(HairpinCount() - 1) = HPName
                    End If

                    Hairpin.AddSpot(Spot)
                End If

                ' EndOfStream is tested after each row is handled, so the final line is parsed
                ' before the loop exits.
                If Reader.EndOfStream Then Exit Do

                Dataline = Reader.ReadLine()
                DataArr = Split(Dataline, vbTab)
            Loop

            Reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Scores all hairpins, then reorders Hairpins by descending Score, which Write relies on for
    ''' its ranked listing. SortScores snapshots each Score, and Array.Sort moves Hairpins in step
    ''' with the ascending keys. Array.Reverse then flips the order, so scores 2, 5, 3 end up as 5,
    ''' 3, 2. Array.Sort does not define the order of equal scores.
    ''' </summary>
    Public Sub Score(Optional ByVal FPR As Form_ProgReport = Nothing)
        If HairpinCount() > 0 Then
            CalculateScores(FPR)

            Dim SortScores(HairpinCount - 1) As Double
            For c1 As Integer = 1 To HairpinCount()
                SortScores(c1 - 1) = Hairpins(c1 - 1).Score
            Next

            Array.Sort(SortScores, Hairpins)
            Array.Reverse(Hairpins)
        End If
    End Sub

    ''' <summary>
    ''' Overwrites FilePath with a tab-delimited report. It writes a settings and counts block, then
    ''' one row per hairpin in the current Hairpins order, then, when Details is set, every spot.
    ''' Hairpin values are rounded to 3 decimals and spot channels to 4.
    ''' </summary>
    Public Sub Write(ByVal FilePath As String, Optional ByVal Details As Boolean = False)
        Dim Writer As New System.IO.StreamWriter(FilePath)

        Writer.WriteLine("RensaTra Hairpin Array Analysis")
        Writer.WriteLine("Source File:" & vbTab & System.IO.Path.GetFileName(ResultsFile))
        Writer.WriteLine("Header Line #:" & vbTab & HeaderLine)
        Writer.WriteLine("Header Line Contains Data:" & vbTab & HeaderContainsData.ToString())

        Writer.WriteLine("OligoName ID:" & vbTab & OligoName_ID)
        Writer.WriteLine("Channel1 ID:" & vbTab & Channel1_ID)
        Writer.WriteLine("Channel2 ID:" & vbTab & Channel2_ID)

        Writer.WriteLine("Score By:" & vbTab & ScoreTypeString())
        Writer.WriteLine("Calc. Average Method:" & vbTab & Averaging.ToString())

        Writer.WriteLine("Use Scrambled Controls:" & vbTab & UseScrambled.ToString())
        Writer.WriteLine("Use Mismatched Controls:" & vbTab & UseMismatched.ToString())
        Writer.WriteLine("Use Flanking Controls:" & vbTab & UseFlanking.ToString())

        Writer.WriteLine("No. of Hairpins:" & vbTab & HairpinCount())
        Writer.WriteLine("No. of Oligos:" & vbTab & OligoCount())
        Writer.WriteLine("No. of Spots:" & vbTab & SpotCount())
        Writer.WriteLine("No. of Flagged Spots:" & vbTab & FlaggedSpotCount())

        Writer.WriteLine("Avg. Backgrnd. Channel1:" & vbTab & Math.Round(Ch1_Background, 3))
        Writer.WriteLine("Avg. Backgrnd. Channel2:" & vbTab & Math.Round(Ch2_Background, 3))

        Writer.WriteLine()
        Writer.WriteLine("Hairpins:")

        ' The three header rows line up with the 22 data columns. These are Name, Score, Score 5p
        ' and Score 3p, followed by Ch1/Ch2 pairs for: corrected 5p and 3p, raw specific 5p and
        ' 3p, mismatch 5p and 3p, scrambled 5p and 3p, and flanking.
        Writer.WriteLine(vbTab & vbTab & vbTab & vbTab & "Probe Corrected" & vbTab & vbTab & vbTab & vbTab & "Probe Average" & vbTab & vbTab & vbTab & vbTab & "Controls Average" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab)
        Writer.WriteLine(vbTab & vbTab & vbTab & vbTab & "5p" & vbTab & vbTab & "3p" & vbTab & vbTab & "5p" & vbTab & vbTab & "3p" & vbTab & vbTab & "5p Mismatch" & vbTab & vbTab & "3p Mismatch" & vbTab & vbTab & "5p Scrambled" & vbTab & vbTab & "3p Scrambled" & vbTab & vbTab & "Flanking" & vbTab)
        Writer.WriteLine("Name" & vbTab & "Score" & vbTab & "Score 5p" & vbTab & "Score 3p" & vbTab & "Ch1" & vbTab & "Ch2" & vbTab & "Ch1" & vbTab & "Ch2" & vbTab & "Ch1" & vbTab & "Ch2" & vbTab & "Ch1" & vbTab & "Ch2" & vbTab & "Ch1" & vbTab & "Ch2" & vbTab & "Ch1" & vbTab & "Ch2" & vbTab & "Ch1" & vbTab & "Ch2" & vbTab & "Ch1" & vbTab & "Ch2" & vbTab & "Ch1" & vbTab & "Ch2")

        If HairpinCount() > 0 Then
            Dim Hairpin As ArrayHairpin

            Dim HairpinNames(HairpinCount - 1) As String
            Dim SortIndicies(HairpinCount - 1) As Integer
            For c1 As Integer = 1 To HairpinCount()
                Hairpin = Hairpins(c1 - 1)

                ' The detail section orders hairpins by SortName, not by score. The names and
                ' original indexes are captured here so the later Array.Sort can carry the indexes
                ' along with the names.
                If Details Then
                    HairpinNames(c1 - 1) = Hairpin.SortName
                    SortIndicies(c1 - 1) = c1 - 1
                End If

                Writer.Write(Hairpin.Name & vbTab & Math.Round(Hairpin.Score, 3))

                Writer.Write(vbTab & Math.Round(Hairpin.Score5p, 3) & vbTab & Math.Round(Hairpin.Score3p, 3))

                Writer.Write(vbTab & Math.Round(Hairpin.Oligos.Ch1_5p, 3) & vbTab & Math.Round(Hairpin.Oligos.Ch2_5p, 3))
                Writer.Write(vbTab & Math.Round(Hairpin.Oligos.Ch1_3p, 3) & vbTab & Math.Round(Hairpin.Oligos.Ch2_3p, 3))

                Writer.Write(vbTab & Math.Round(Hairpin.Oligos.Specific_5p.Channel1, 3) & vbTab & Math.Round(Hairpin.Oligos.Specific_5p.Channel2, 3))
                Writer.Write(vbTab & Math.Round(Hairpin.Oligos.Specific_3p.Channel1, 3) & vbTab & Math.Round(Hairpin.Oligos.Specific_3p.Channel2, 3))

                Writer.Write(vbTab & Math.Round(Hairpin.Oligos.Mismatch_5p.Channel1, 3) & vbTab & Math.Round(Hairpin.Oligos.Mismatch_5p.Channel2, 3))
                Writer.Write(vbTab & Math.Round(Hairpin.Oligos.Mismatch_3p.Channel1, 3) & vbTab & Math.Round(Hairpin.Oligos.Mismatch_3p.Channel2, 3))

                Writer.Write(vbTab & Math.Round(Hairpin.Oligos.Scramble_5p.Channel1, 3) & vbTab & Math.Round(Hairpin.Oligos.Scramble_5p.Channel2, 3))
                Writer.Write(vbTab & Math.Round(Hairpin.Oligos.Scramble_3p.Channel1, 3) & vbTab & Math.Round(Hairpin.Oligos.Scramble_3p.Channel2, 3))

                Writer.WriteLine(vbTab & Math.Round(Hairpin.Oligos.Flanking.Channel1, 3) & vbTab & Math.Round(Hairpin.Oligos.Flanking.Channel2, 3))
            Next

            If Details Then
                Writer.WriteLine()
                Writer.WriteLine("Spots:")
                Writer.WriteLine("Name" & vbTab & "Channel1" & vbTab & "Channel2" & vbTab & "Flags")


                Dim Spot As OligoSpot
                ' Sorts the padded names ascending and moves the indexes with them, so
                ' SortIndicies(0) points at the hairpin with the lowest name.
                Array.Sort(HairpinNames, SortIndicies)

                For h As Integer = 1 To SortIndicies.Length
                    Dim HairpinIndex As Integer = SortIndicies(h - 1)
                    Hairpin = Hairpins(HairpinIndex)

                    ' Spots are listed in OligoTypes order. The Flags column is the number of set
                    ' flags, from 0 to 3.
                    For Each OligoType As OligoType In Hairpin.Oligos.OligoTypes()
                        For o As Integer = 1 To OligoType.OligoCount
                            For s As Integer = 1 To OligoType.Oligos(o - 1).SpotCount
                                Spot = OligoType.Oligos(o - 1).Spots(s - 1)

                                Writer.WriteLine(Spot.SpotName & vbTab & Math.Round(Spot.Channel1, 4) & vbTab & Math.Round(Spot.Channel2, 4) & vbTab & Spot.FlagsToInteger())
                            Next
                        Next
                    Next
                Next
            End If
        End If

        Writer.Close()
    End Sub

    ''' <summary>
    ''' One named hairpin. Its scores are read through its OligoSet, which CalculateScores fills.
    ''' </summary>
    Public Class ArrayHairpin
        ''' <summary>
        ''' Analyzer that created this hairpin, set by the constructor.
        ''' </summary>
        Public HairpinArray As HairpinArray_AnalyzerClass
        Public Name As String
        Public Oligos As New OligoSet()

        ''' <summary>
        ''' Pads the number after the two-letter prefix to as many digits as the largest Integer has,
        ''' so string sorting matches numeric order. "MR7" becomes "MR0000000007" and
        ''' "MR12" becomes "MR0000000012". Val keeps only the leading number. Names must be at least two
        ''' characters or Substring throws.
        ''' </summary>
        Public ReadOnly Property SortName() As String
            Get
                Dim tNum As Integer
                tNum = CInt(Val(Name.Substring(2)))

                Return Name.Substring(0, 2) & tNum.ToString.PadLeft(Integer.MaxValue.ToString.Length, "0"c)
            End Get
        End Property

        Public Sub New(ByVal HairpinArray As HairpinArray_AnalyzerClass, Optional ByVal Name As String = "")
            Me.Name = Name
            Me.HairpinArray = HairpinArray
        End Sub

        Public Sub AddSpot(ByVal ASpot As OligoSpot)
            Oligos.AddSpot(ASpot)
        End Sub

        ''' <summary>
        ''' Runs OligoSet.CalculateScore, whose results then show through Score, Score5p and
        ''' Score3p.
        ''' </summary>
        Public Function CalculateScore(ByVal Array As HairpinArray_AnalyzerClass) As Double
            Oligos.CalculateScore(Array)
        End Function

        ''' <summary>
        ''' The larger of the 5p and 3p scores; this is the key that the analyzer's Score method
        ''' sorts hairpins by.
        ''' </summary>
        Public ReadOnly Property Score() As Double
            Get
                Return Oligos.Score
            End Get
        End Property

        Public ReadOnly Property Score5p() As Double
            Get
                Return Oligos.Score5p
            End Get
        End Property
        Public ReadOnly Property Score3p() As Double
            Get
                Return Oligos.Score3p
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Groups a hairpin's spots into seven oligo types. It also holds the corrected channel values
    ''' and the 5p and 3p scores derived from them, written either by the analyzer's CalculateScores
    ''' or by CalculateScore here.
    ''' </summary>
    Public Class OligoSet
        Public Specific_5p As New OligoType()
        Public Specific_3p As New OligoType()

        Public Scramble_5p As New OligoType()
        Public Scramble_3p As New OligoType()

        Public Mismatch_5p As New OligoType()
        Public Mismatch_3p As New OligoType()

        Public Flanking As New OligoType()

        Public Ch1_5p, Ch1_3p, Ch2_5p, Ch2_3p As Double

        Public Score5p, Score3p As Double

        ''' <summary>
        ''' Fixed order used by every counting and reporting loop: specific 5p, specific 3p,
        ''' scrambled 5p, scrambled 3p, mismatch 5p, mismatch 3p, flanking.
        ''' </summary>
        Public Function OligoTypes() As OligoType()
            Dim tArr(6) As OligoType

            tArr(0) = Specific_5p
            tArr(1) = Specific_3p

            tArr(2) = Scramble_5p
            tArr(3) = Scramble_3p

            tArr(4) = Mismatch_5p
            tArr(5) = Mismatch_3p

            tArr(6) = Flanking

            Return tArr
        End Function

        ''' <summary>
        ''' Total oligos across all seven types. No return type is declared, so callers receive the
        ''' count as an Object.
        ''' </summary>
        Public Function OligoCount()
            Dim Count As Integer

            Count += Specific_5p.OligoCount
            Count += Specific_3p.OligoCount

            Count += Scramble_5p.OligoCount
            Count += Scramble_3p.OligoCount

            Count += Mismatch_5p.OligoCount
            Count += Mismatch_3p.OligoCount

            Count += Flanking.OligoCount

            Return Count
        End Function

        ''' <summary>
        ''' Routes a spot by the second underscore-separated token of its name, so "MR12_3pMm_R1"
        ''' goes to Mismatch_3p. Both 5pFl and 3pFl land in the single Flanking type. Any other
        ''' token, or a name without an underscore, drops the spot silently.
        ''' </summary>
        Public Sub AddSpot(ByVal ASpot As OligoSpot)
            Dim OType As OligoType

            Select Case ASpot.TypeString()
                Case ""
                    Exit Sub
                Case "5p"
                    OType = Specific_5p
                Case "3p"
                    OType = Specific_3p
                Case "5pSc"
                    OType = Scramble_5p
                Case "3pSc"
                    OType = Scramble_3p
                Case "5pMm"
                    OType = Mismatch_5p
                Case "3pMm"
                    OType = Mismatch_3p
                Case "5pFl"
                    OType = Flanking
                Case "3pFl"
                    OType = Flanking
            End Select

            If Not IsNothing(OType) Then
                OType.AddSpot(ASpot)
            End If
        End Sub

        ''' <summary>
        ''' Scores without a background. Each control average raises the specific type's CorrVal to
        ''' the largest control seen, and that maximum is subtracted, clamped at 0. The specific
        ''' types are averaged first because AverageChannels resets CorrVal to 0. Flanking raises
        ''' only the 5p correction here. E.g. specific 5p channel 1 of 500, with scrambled 120 and
        ''' mismatch 300, gives Ch1_5p 200.
        ''' </summary>
        Public Function CalculateScore(ByVal HPArray As HairpinArray_AnalyzerClass) As Double
            Specific_5p.AverageChannels(HPArray)
            Specific_3p.AverageChannels(HPArray)

            If HPArray.UseScrambled Then
                Scramble_5p.AverageChannels(HPArray)
                If Scramble_5p.Channel1 > Specific_5p.Channel1_CorrVal Then
                    Specific_5p.Channel1_CorrVal = Scramble_5p.Channel1
                End If
                If Scramble_5p.Channel2 > Specific_5p.Channel2_CorrVal Then
                    Specific_5p.Channel2_CorrVal = Scramble_5p.Channel2
                End If

                Scramble_3p.AverageChannels(HPArray)
                If Scramble_3p.Channel1 > Specific_3p.Channel1_CorrVal Then
                    Specific_3p.Channel1_CorrVal = Scramble_3p.Channel1
                End If
                If Scramble_3p.Channel2 > Specific_3p.Channel2_CorrVal Then
                    Specific_3p.Channel2_CorrVal = Scramble_3p.Channel2
                End If
            End If

            If HPArray.UseMismatched Then
                Mismatch_5p.AverageChannels(HPArray)
                If Mismatch_5p.Channel1 > Specific_5p.Channel1_CorrVal Then
                    Specific_5p.Channel1_CorrVal = Mismatch_5p.Channel1
                End If
                If Mismatch_5p.Channel2 > Specific_5p.Channel2_CorrVal Then
                    Specific_5p.Channel2_CorrVal = Mismatch_5p.Channel2
                End If

                Mismatch_3p.AverageChannels(HPArray)
                If Mismatch_3p.Channel1 > Specific_3p.Channel1_CorrVal Then
                    Specific_3p.Channel1_CorrVal = Mismatch_3p.Channel1
                End If
                If Mismatch_3p.Channel2 > Specific_3p.Channel2_CorrVal Then
                    Specific_3p.Channel2_CorrVal = Mismatch_3p.Channel2
                End If
            End If

            If HPArray.UseFlanking Then
                Flanking.AverageChannels(HPArray)
                If Flanking.Channel1 > Specific_5p.Channel1_CorrVal Then
                    Specific_5p.Channel1_CorrVal = Flanking.Channel1
                End If
                If Flanking.Channel2 > Specific_5p.Channel2_CorrVal Then
                    Specific_5p.Channel2_CorrVal = Flanking.Channel2
                End If
            End If

            Ch1_5p = Specific_5p.Channel1 - Specific_5p.Channel1_CorrVal
            Ch1_3p = Specific_3p.Channel1 - Specific_3p.Channel1_CorrVal
            Ch2_5p = Specific_5p.Channel2 - Specific_5p.Channel2_CorrVal
            Ch2_3p = Specific_3p.Channel2 - Specific_3p.Channel2_CorrVal

            If Ch1_5p < 0 Then Ch1_5p = 0
            If Ch1_3p < 0 Then Ch1_3p = 0
            If Ch2_5p < 0 Then Ch2_5p = 0
            If Ch2_3p < 0 Then Ch2_3p = 0

            Select Case HPArray.ScoreMode
                Case ScoreType.Channel1
                    Score5p = Ch1_5p
                    Score3p = Ch1_3p
                Case ScoreType.Channel2
                    Score5p = Ch2_5p
                    Score3p = Ch2_3p
                Case ScoreType.Channel1_by_Channel2
                    If Ch2_5p <> 0 Then
                        Score5p = Ch1_5p / Ch2_5p
                    Else
                        Score5p = 0
                    End If

                    If Ch2_3p <> 0 Then
                        Score3p = Ch1_3p / Ch2_3p
                    Else
                        Score3p = 0
                    End If
                Case ScoreType.Channel2_by_Channel1
                    If Ch1_5p <> 0 Then
                        Score5p = Ch2_5p / Ch1_5p
                    Else
                        Score5p = 0
                    End If

                    If Ch1_3p <> 0 Then
                        Score3p = Ch2_3p / Ch1_3p
                    Else
                        Score3p = 0
                    End If
            End Select
        End Function

        ''' <summary>
        ''' The hairpin's score is whichever of Score5p and Score3p is larger; ties return Score3p,
        ''' which is the same number.
        ''' </summary>
        Public ReadOnly Property Score() As Double
            Get
                If Score5p > Score3p Then
                    Return Score5p
                Else
                    Return Score3p
                End If
            End Get
        End Property
    End Class

    ''' <summary>
    ''' All oligos of one type within a hairpin, with their combined channel values and the CorrVal
    ''' maxima used by OligoSet.CalculateScore.
    ''' </summary>
    Public Class OligoType
        Public Oligos() As Oligo
        Public Score As Double

        Public Channel1, Channel2, Channel1_CorrVal, Channel2_CorrVal As Double

        Public Sub New()
            Channel1_CorrVal = 0
            Channel2_CorrVal = 0
        End Sub

        Public Function OligoCount() As Integer
            If IsNothing(Oligos) Then Return 0

            Return Oligos.Length
        End Function

        Public Function SpotCount()
            If OligoCount() > 0 Then
                Dim tCount As Integer
                For Each OItem As Oligo In Oligos
                    tCount += OItem.SpotCount()
                Next

                Return tCount
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Replicate spots share an oligo, keyed by the spot name before "_R", so "MR12_5p_R1" and
        ''' "MR12_5p_R2" both join oligo "MR12_5p". A key not yet present creates a new oligo
        ''' appended at the end. The matching is a linear search by name, and the function returns
        ''' the spot.
        ''' </summary>
        Public Function AddSpot(ByVal ASpot As OligoSpot) As OligoSpot
            Dim targetName As String = ASpot.OligoName

            If OligoCount() > 0 Then
                Dim tOligo As Oligo

                For Each tOItem As Oligo In Oligos
                    If tOItem.Name = targetName Then
                        tOligo = tOItem
                        Exit For
                    End If
                Next

                If Not IsNothing(tOligo) Then
                    Return tOligo.AddSpot(ASpot)
                End If
            End If

            Dim Oligo As New Oligo(targetName)

            ReDim Preserve Oligos(Me.OligoCount())
            Oligos(Me.OligoCount() - 1) = Oligo

            Return Oligo.AddSpot(ASpot)
        End Function

        ''' <summary>
        ''' Concatenates every oligo's unflagged values for one channel, where 1 selects Channel1
        ''' and any other number selects Channel2. Each ReDim grows the array by tVal.Length, and
        ''' the copy fills the new tail. E.g. oligos giving 3 and then 2 values produce length 3,
        ''' then 5, with the second block copied from offset 3. Returns Nothing when there are no
        ''' oligos or every spot is flagged.
        ''' </summary>
        Public Function ValueArray(ByVal Channel As Byte) As Decimal()
            If OligoCount() = 0 Then
                Return Nothing
            End If

            Dim tVal() As Decimal
            Dim finalArr() As Decimal

            For Each Oligo As Oligo In Oligos
                tVal = Oligo.ValueArray(Channel)

                If Not IsNothing(tVal) Then
                    If IsNothing(finalArr) Then
                        ReDim finalArr(tVal.Length - 1)
                    Else
                        ReDim Preserve finalArr(finalArr.Length + (tVal.Length - 1))
                    End If

                    Array.Copy(tVal, 0, finalArr, finalArr.Length - tVal.Length, tVal.Length)
                End If
            Next

            Return finalArr
        End Function

        ''' <summary>
        ''' Sum of the oligos' ValidSpotCount fields, which are current only after AverageChannels
        ''' has run.
        ''' </summary>
        Public Function ValidSpotCount() As Integer
            Dim tCount As Integer

            If OligoCount() > 0 Then
                For Each Oligo As Oligo In Oligos
                    tCount += Oligo.ValidSpotCount
                Next
            End If

            Return tCount
        End Function

        ''' <summary>
        ''' Resets the channels, CorrVal and Score, averages each oligo, then combines them. A lone
        ''' oligo is copied directly even if all its spots are flagged, in which case it contributes
        ''' 0. With several oligos, only those with a valid spot count. One such oligo is copied,
        ''' two or more are averaged by the analyzer's Averaging mode, and none leaves both channels
        ''' at 0.
        ''' </summary>
        Public Sub AverageChannels(ByVal HPArray As HairpinArray_AnalyzerClass)
            Channel1 = 0
            Channel2 = 0

            Channel1_CorrVal = 0
            Channel2_CorrVal = 0

            Score = 0

            If OligoCount() > 0 Then
                For Each Oligo As Oligo In Oligos
                    Oligo.AverageChannels(HPArray)
                Next

                If OligoCount() = 1 Then
                    Channel1 = Oligos(0).Channel1
                    Channel2 = Oligos(0).Channel2
                ElseIf OligoCount() > 1 Then
                    Dim validcount As Integer = 0
                    Dim Ch1Arr(), Ch2Arr() As Decimal

                    For Each Oligo As Oligo In Oligos
                        If Oligo.ValidSpotCount > 0 Then
                            validcount += 1
                            ReDim Preserve Ch1Arr(validcount - 1)
                            ReDim Preserve Ch2Arr(validcount - 1)
                            Ch1Arr(validcount - 1) = Oligo.Channel1
                            Ch2Arr(validcount - 1) = Oligo.Channel2
                        End If
                    Next

                    If validcount = 1 Then
                        Channel1 = Ch1Arr(0)
                        Channel2 = Ch2Arr(0)
                    ElseIf validcount > 0 Then
                        Channel1 = CDbl(Mathematical.Average(Ch1Arr, HPArray.Averaging))
                        Channel2 = CDbl(Mathematical.Average(Ch2Arr, HPArray.Averaging))
                    End If
                End If
            End If

            ' The type's Score follows ScoreMode the same way the per-oligo score does, with 0 for
            ' a zero denominator.
            Select Case HPArray.ScoreMode
                Case ScoreType.Channel1
                    Score = Channel1
                Case ScoreType.Channel2
                    Score = Channel2
                Case ScoreType.Channel1_by_Channel2
                    If Channel2 <> 0 Then
                        Score = Channel1 / Channel2
                    Else
                        Score = 0
                    End If
                Case ScoreType.Channel2_by_Channel1
                    If Channel1 <> 0 Then
                        Score = Channel2 / Channel1
                    Else
                        Score = 0
                    End If
            End Select
        End Sub
    End Class

    ''' <summary>
    ''' One probe oligo with its replicate spots. Channel1, Channel2 and ValidSpotCount are derived
    ''' by AverageChannels and read by the owning OligoType.
    ''' </summary>
    Public Class Oligo
        Public Name As String
        Public Spots() As OligoSpot
        Public Score As Double

        ''' <summary>
        ''' Number of unflagged spots as of the last AverageChannels call; 0 before that method
        ''' runs.
        ''' </summary>
        Public ValidSpotCount As Integer
        Public Channel1, Channel2 As Double

        Public Sub New(Optional ByVal Name As String = "")
            Me.Name = Name
        End Sub

        Public Function SpotCount() As Integer
            If IsNothing(Spots) Then Return 0

            Return Spots.Length
        End Function

        ''' <summary>
        ''' Appends the spot by growing Spots by one; there is no duplicate check.
        ''' </summary>
        Public Function AddSpot(ByVal ASpot As OligoSpot) As OligoSpot
            ReDim Preserve Spots(SpotCount())
            Spots(Me.SpotCount() - 1) = ASpot

            Return ASpot
        End Function

        ''' <summary>
        ''' Name up to the first underscore, e.g. "MR12" from "MR12_5p".
        ''' </summary>
        Public Function HairpinName() As String
            Return Split(Name, "_")(0)
        End Function

        ''' <summary>
        ''' Collects unflagged spot values for channel 1 when Channel is 1, and for channel 2
        ''' otherwise. Returns Nothing when there are no spots or all are flagged, because tValArr
        ''' is dimensioned only on the first unflagged spot.
        ''' </summary>
        Public Function ValueArray(ByVal Channel As Byte) As Decimal()
            If SpotCount() = 0 Then
                Return Nothing
            End If

            Dim Count As Integer
            Dim tValArr() As Decimal

            For Each Spot As OligoSpot In Spots
                If Spot.Flagged() = False Then
                    Count += 1
                    ReDim Preserve tValArr(Count - 1)
                    If Channel = 1 Then
                        tValArr(Count - 1) = Spot.Channel1
                    Else
                        tValArr(Count - 1) = Spot.Channel2
                    End If
                End If
            Next

            Return tValArr
        End Function

        ''' <summary>
        ''' A single spot is used as it is unless it is flagged. With several spots, only unflagged
        ''' ones count: one is copied directly and two or more are averaged by Averaging. If every
        ''' spot is flagged, both channels and ValidSpotCount stay 0.
        ''' </summary>
        Public Sub AverageChannels(ByVal HPArray As HairpinArray_AnalyzerClass)
            Channel1 = 0
            Channel2 = 0

            ValidSpotCount = 0

            Score = 0

            If SpotCount() = 1 Then
                If Spots(0).Flagged = False Then
                    Channel1 = Spots(0).Channel1
                    Channel2 = Spots(0).Channel2

                    ValidSpotCount = 1
                End If
            ElseIf SpotCount() > 1 Then
                Dim validcount As Integer = 0
                Dim Ch1Arr(), Ch2Arr() As Decimal

                For Each Spot As OligoSpot In Spots
                    If Spot.Flagged() = False Then
                        validcount += 1
                        ReDim Preserve Ch1Arr(validcount - 1)
                        ReDim Preserve Ch2Arr(validcount - 1)
                        Ch1Arr(validcount - 1) = Spot.Channel1
                        Ch2Arr(validcount - 1) = Spot.Channel2
                    End If
                Next

                ValidSpotCount = validcount
                If validcount = 1 Then
                    Channel1 = Ch1Arr(0)
                    Channel2 = Ch2Arr(0)
                ElseIf validcount > 0 Then
                    Channel1 = CDbl(Mathematical.Average(Ch1Arr, HPArray.Averaging))
                    Channel2 = CDbl(Mathematical.Average(Ch2Arr, HPArray.Averaging))
                End If
            End If

            Select Case HPArray.ScoreMode
                Case ScoreType.Channel1
                    Score = Channel1
                Case ScoreType.Channel2
                    Score = Channel2
                Case ScoreType.Channel1_by_Channel2
                    If Channel2 <> 0 Then
                        Score = Channel1 / Channel2
                    Else
                        Score = 0
                    End If
                Case ScoreType.Channel2_by_Channel1
                    If Channel1 <> 0 Then
                        Score = Channel2 / Channel1
                    Else
                        Score = 0
                    End If
            End Select
        End Sub
    End Class

    ''' <summary>
    ''' One parsed data row: its name, two channel intensities and three flag fields. The hairpin,
    ''' type, oligo and replicate are all derived by splitting SpotName.
    ''' </summary>
    Public Class OligoSpot
        Public SpotName As String
        Public Channel1, Channel2 As Double
        Public Flags As Byte = 0
        Public FlagAuto, FlagManual, FlagValue As Boolean

        Public Score As Double

        ''' <summary>
        ''' Returns Nothing for an empty line. Otherwise it splits the line on tabs and applies the
        ''' same checks as NewFromDataArray. No return type is declared, so callers receive an
        ''' Object.
        ''' </summary>
        Public Shared Function NewFromDataline(ByVal Dataline As String, ByVal NameTab As Integer, ByVal Channel1_Tab As Integer, ByVal Channel2_Tab As Integer, ByVal Flag_Tabs() As Integer)
            If Dataline = "" Then Return Nothing

            Dim DataArr = Split(Dataline, vbTab)

            Return NewFromDataArray(DataArr, NameTab, Channel1_Tab, Channel2_Tab, Flag_Tabs)
        End Function

        ''' <summary>
        ''' Builds a spot from one tab-split row and returns Nothing for any row that is not a
        ''' usable probe. After double quotes are removed, the name cell must start with MD or MR
        ''' and contain _5p or _3p. Channel1 must pass IsNumeric, and Channel2 is required only when
        ''' its column is not negative. Val then parses the number, so "1234.5" becomes 1234.5.
        ''' </summary>
        Public Shared Function NewFromDataArray(ByVal DataArr() As String, ByVal NameTab As Integer, ByVal Channel1_Tab As Integer, ByVal Channel2_Tab As Integer, ByVal Flag_Tabs() As Integer)
            If IsNothing(DataArr) Then Return Nothing

            Dim spot As New OligoSpot()

            If NameTab >= DataArr.Length Then Return Nothing
            Dim tName As String = DataArr(NameTab).Replace("""", "")
            If Not tName.StartsWith("MD") AndAlso Not tName.StartsWith("MR") Then Return Nothing
            If Not tName.Contains("_5p") AndAlso Not tName.Contains("_3p") Then Return Nothing
            spot.SpotName = tName

            If Channel1_Tab >= DataArr.Length Then Return Nothing
            If Not IsNumeric(DataArr(Channel1_Tab)) Then Return Nothing
            spot.Channel1 = Val(DataArr(Channel1_Tab))

            If Channel2_Tab >= 0 Then
                If Channel2_Tab >= DataArr.Length Then Return Nothing
                If Not IsNumeric(DataArr(Channel2_Tab)) Then Return Nothing
                spot.Channel2 = Val(DataArr(Channel2_Tab))
            End If

            If Not IsNothing(Flag_Tabs) Then
                ' A configured flag column beyond the row rejects the whole row. Any cell not
                ' exactly "0", including "0.0", sets FlagManual.
                For Each Flag As Integer In Flag_Tabs
                    If Flag >= 0 Then
                        If Flag >= DataArr.Length Then Return Nothing
                        If Not DataArr(Flag) = "0" Then spot.FlagManual = True
                    End If
                Next
            End If

            Return spot
        End Function

        ''' <summary>
        ''' Spot name before the first "_R"; this is the key that OligoType.AddSpot groups
        ''' replicates by. A name without "_R" is its own oligo name.
        ''' </summary>
        Public Function OligoName() As String
            Return Split(SpotName, "_R")(0)
        End Function


        Public Function HairpinName() As String
            Return Split(SpotName, "_")(0)
        End Function

        ''' <summary>
        ''' Second underscore-separated token, e.g. "5pSc" from "MR12_5pSc_R2". It is empty when the
        ''' name has no underscore, and OligoSet.AddSpot then drops the spot.
        ''' </summary>
        Public Function TypeString() As String
            Dim tarr() As String = Split(SpotName, "_")

            If tarr.Length > 1 Then
                Return tarr(1)
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Number after the first "_R", e.g. 3 from "MR12_5p_R3"; 1 when the name has no "_R".
        ''' </summary>
        Public Function Replicate() As Integer
            If SpotName.Contains("_R") Then
                Return CInt(Val(Split(SpotName, "_R")(1)))
            Else
                Return 1
            End If
        End Function

        ''' <summary>
        ''' True when any of the three flag fields is set. Flagged spots are left out of every
        ''' average and value array.
        ''' </summary>
        Public Function Flagged() As Boolean
            If FlagAuto Or FlagManual Or FlagValue Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Count of set flags, from 0 to 3, written to the Flags column of the detail report; the
        ''' count does not show which flag is set.
        ''' </summary>
        Public Function FlagsToInteger() As Integer
            Dim FlagInt As Integer = 0
            If FlagAuto Then FlagInt += 1
            If FlagManual Then FlagInt += 1
            If FlagValue Then FlagInt += 1

            Return FlagInt
        End Function
    End Class
End Class
