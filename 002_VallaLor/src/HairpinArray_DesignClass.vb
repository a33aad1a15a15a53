' Designs oligo probes around hairpins found in a sequence file and writes them out as a
' tab-separated list. The outer class owns the sequence file, the settings and two ProbeCollection
' objects, one per hairpin orientation (0 and 1). Each collection filters and sorts the file's
' hairpins and derives one CoreRegion per hairpin. From each region it builds a ProbeSet holding a
' 5' probe, a 3' probe and optional flanking probes. ProbeTemplate turns a position and size into
' an upper-case sequence, wrapping past the end when the file's conformation is 1 and clipping
' otherwise. A build (BuildAll or the build methods) must run before SaveProbes, which expands the
' built sets into replicate, scrambled, mismatch and flanking lines.
Imports System.Math
''' <summary>
''' Each ProbeCollection reads Settings and the sequence file through its Parent reference, so a
''' settings change is seen at that collection's next build.
''' </summary>
Public Class HairpinArray_DesignClass
    Public RensaTraFile As RensaTraFile
    Public Forward As ProbeCollection
    Public Reverse As ProbeCollection
    Public Settings As New ArraySettings()
    '---------------------------------------------------
    Public Sub BuildAll()
        ' Replaces both collections with fresh ones before building, which discards cached
        ' hairpins and core regions; the build methods on an existing collection reuse regions
        ' built earlier, so this is the call to make after changing probe size, offsets or
        ' FromLoop.
        Forward = New ProbeCollection(Me, 0)
        Reverse = New ProbeCollection(Me, 1)

        BuildProbeCollections()

    End Sub
    ''' <summary>
    ''' Only stores the sequence file and creates empty forward (orientation 0) and reverse
    ''' (orientation 1) collections; nothing is computed until a build method runs.
    ''' </summary>
    Public Sub New(RensatraFile As RensaTraFile)
        Me.RensaTraFile = RensatraFile

        Forward = New ProbeCollection(Me, 0)
        Reverse = New ProbeCollection(Me, 1)

    End Sub
    ''' <summary>
    ''' Builds probe sets on the existing collection objects, so hairpins and core regions already
    ''' built are kept as they are; BuildProbeSets below does the same thing.
    ''' </summary>
    Public Sub BuildProbeCollections()

        Forward.BuildProbeSets()
        Reverse.BuildProbeSets()

    End Sub

    Public Sub BuildProbeSets()
        Forward.BuildProbeSets()
        Reverse.BuildProbeSets()

    End Sub
    ''' <summary>
    ''' Forward sets come first, then reverse: 3 forward and 2 reverse sets fill a new array at
    ''' indices 0-2 and 3-4. With only one side filled it returns that collection's own array, and
    ''' with neither it returns Nothing, which SaveProbes checks.
    ''' </summary>
    Public ReadOnly Property AllProbeSets As ProbeSet()
        Get
            If Forward.ProbeSetCount > 0 AndAlso Reverse.ProbeSetCount > 0 Then
                Dim Probes(Forward.ProbeSetCount + Reverse.ProbeSetCount - 1) As ProbeSet
                Array.Copy(Forward.ProbeSets, 0, Probes, 0, Forward.ProbeSetCount)
                Array.Copy(Reverse.ProbeSets, 0, Probes, Forward.ProbeSetCount, Reverse.ProbeSetCount)
                Return Probes
            ElseIf Forward.ProbeSetCount > 0 Then
                Return Forward.ProbeSets

            ElseIf Reverse.ProbeSetCount > 0 Then
                Return Reverse.ProbeSets

            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Writes one line per oligo: name, tab, then 5' linker + sequence + 3' linker. The
    ''' StreamWriter overwrites FilePath and is closed in Finally even if reading a probe throws.
    ''' </summary>
    Public Sub SaveProbes(FilePath As String)

        Dim SW As New IO.StreamWriter(FilePath)
        Try

            ' A linker text is used only when its Use flag is on; otherwise nothing is added on
            ' that side.
            Dim Lnk5 As String = ""
            If Settings.Linkers.UseLnk5 Then
                Lnk5 = Settings.Linkers.Lnk5
            End If

            Dim Lnk3 As String = ""
            If Settings.Linkers.UseLnk3 Then
                Lnk3 = Settings.Linkers.Lnk3
            End If

            Dim ProbeSets = AllProbeSets

            If Not IsNothing(ProbeSets) Then
                For p = 0 To ProbeSets.Length - 1
                    ' Set when either core probe yields a sequence. Flanking lines for the set are
                    ' written only then, so a hairpin whose two core probes were both clipped away
                    ' gets no flanking lines either.
                    Dim AtLeastOne As Boolean = False
                    For s = 1 To 2 'Do it for the 5p and the 3p probe

                        Dim Probe As ProbeTemplate
                        If s = 1 Then
                            Probe = ProbeSets(p).Probe5p
                        ElseIf s = 2 Then
                            Probe = ProbeSets(p).Probe3p

                        End If

                        Dim OligoName As String = Probe.Name
                        ' With strict size, a probe clipped at a linear sequence end comes back
                        ' empty and is skipped together with all its controls.
                        Dim Sequence As String = Probe.GetSequence(RensaTraFile, True)

                        If Sequence <> "" Then
                            AtLeastOne = True
                            Dim Replicates As Integer
                            Replicates = Settings.Probes.Replicates
                            ' Names get an _R suffix only when more than one replicate is wanted,
                            ' e.g. 3 replicates of hp7_5p give hp7_5p_R1 to hp7_5p_R3; a count of
                            ' 0 or less writes nothing.
                            For r = 1 To Replicates

                                If Replicates > 1 Then
                                    SW.WriteLine(OligoName & "_R" & r & vbTab & Lnk5 & Sequence & Lnk3)
                                Else
                                    SW.WriteLine(OligoName & vbTab & Lnk5 & Sequence & Lnk3)
                                End If
                            Next

                            'Scrambled
                            If Settings.Controls.Scrambled.Use Then
                                ' Each of Count scrambled variants comes from its own
                                ' GetScrambledSequence call and is written Replicates times. The
                                ' name shows the variant number only when Count > 1 and the
                                ' replicate number only when Replicates > 1, e.g. Count 2 with
                                ' Replicates 3 gives hp7_5pSc_1_R1 through hp7_5pSc_2_R3.
                                Dim Count As Integer
                                Count = Settings.Controls.Scrambled.Count
                                Replicates = Settings.Controls.Scrambled.Replicates
                                For c = 1 To Count
                                    Sequence = Probe.GetScrambledSequence(RensaTraFile, -1)
                                    For r = 1 To Replicates

                                        If Count = 1 AndAlso Replicates = 1 Then
                                            SW.WriteLine(OligoName & "Sc" & vbTab & Lnk5 & Sequence & Lnk3)
                                        ElseIf Count = 1 AndAlso Replicates > 1 Then
                                            SW.WriteLine(OligoName & "Sc_R" & r & vbTab & Lnk5 & Sequence & Lnk3)
                                        ElseIf Count > 1 AndAlso Replicates = 1 Then
                                            SW.WriteLine(OligoName & "Sc_" & c & vbTab & Lnk5 & Sequence & Lnk3)
                                        ElseIf Count > 1 AndAlso Replicates > 1 Then
                                            SW.WriteLine(OligoName & "Sc_" & c & "_R" & r & vbTab & Lnk5 & Sequence & Lnk3)

                                        End If
                                    Next
                                Next
                            End If
                            'Mismatches
                            If Settings.Controls.Mismatch.Use Then
                                ' The mismatch control is built once per probe and repeated for
                                ' its replicates. The 5' probe passes StartFromEnd True and the 3'
                                ' probe False. The result is upper-cased afterwards because
                                ' GetMismatchedSequence returns whatever MismatchOligo produces.
                                If s = 1 Then
                                    Sequence = Probe.GetMismatchedSequence(RensaTraFile, Settings.Controls.Mismatch.Distances, True, True)
                                ElseIf s = 2 Then
                                    Sequence = Probe.GetMismatchedSequence(RensaTraFile, Settings.Controls.Mismatch.Distances, True, False)
                                End If

                                Sequence = Sequence.ToUpper


                                Replicates = Settings.Controls.Mismatch.Replicates
                                For r = 1 To Replicates

                                    If Replicates > 1 Then
                                        SW.WriteLine(OligoName & "Mm_R" & r & vbTab & Lnk5 & Sequence & Lnk3)
                                    Else
                                        SW.WriteLine(OligoName & "Mm" & vbTab & Lnk5 & Sequence & Lnk3)
                                    End If
                                Next
                            End If


                        End If
                    Next


                    'Flanking region probes

                    If AtLeastOne AndAlso Settings.Controls.Flanking.Use AndAlso ProbeSets(p).FlankingCount > 0 Then
                        ' Flanking probes belong to the probe set, not to one core probe, so they
                        ' are written after both core probes. They use their own Replicates and
                        ' get no scrambled or mismatch controls.
                        Dim FLcount As Integer
                        FLcount = ProbeSets(p).FlankingCount
                        For f = 1 To FLcount
                            Dim Replicates As Integer
                            Replicates = Settings.Controls.Flanking.Replicates
                            Dim OligoName As String = ProbeSets(p).Flanking(f - 1).Name
                            ' Strict size again: a flanking window clipped at a linear end gives
                            ' an empty sequence and is left out.
                            Dim Sequence As String = ProbeSets(p).Flanking(f - 1).GetSequence(RensaTraFile, True)
                            If Sequence <> "" Then
                                For r = 1 To Replicates

                                    If Replicates > 1 Then
                                        SW.WriteLine(OligoName & "_R" & r & vbTab & Lnk5 & Sequence & Lnk3)
                                    Else
                                        SW.WriteLine(OligoName & vbTab & Lnk5 & Sequence & Lnk3)
                                    End If
                                Next
                            End If
                        Next

                    End If
                Next

            End If

        Finally
            SW.Close()
        End Try

    End Sub

    ''' <summary>
    ''' ProbeSize is another name for Probes.Size, so setting either one changes the length used for
    ''' core regions, core probes and flanking windows.
    ''' </summary>
    Public Class ArraySettings
        Public Property ProbeSize As Integer
            Get

                Return Probes.Size
            End Get
            Set(value As Integer)
                Probes.Size = value
            End Set
        End Property


        Public Probes As New Class_Settings_Probes
        Public Controls As New Class_Settings_Controls
        Public Linkers As New Class_Settings_Linker
    End Class

    ''' <summary>
    ''' Size, Offset5p and Offset3p shape each core region in BuildCoreRegions, and FromLoop chooses
    ''' whether the region is sized from the hairpin loop or from the apex alone.
    ''' </summary>
    Public Class Class_Settings_Probes
        Public Size As Integer = 30
        Public Replicates As Integer = 1
        Public FromLoop As Boolean = True
        Public Offset5p As Integer = 2
        Public Offset3p As Integer = 0

    End Class
    Public Class Class_Settings_Controls
        Public Mismatch As New Class_Settings_Mismatch
        Public Flanking As New Class_Settings_Flanking
        Public Scrambled As New Class_Settings_Scrambled
    End Class

    Public Class Class_Settings_Scrambled
        Public Use As Boolean = False
        Public Replicates As Integer = 1
        Public Count As Integer = 1
    End Class
    ''' <summary>
    ''' Distances is passed unchanged to MismatchOligo; a negative value makes GetMismatchedSequence
    ''' return the probe sequence as is.
    ''' </summary>
    Public Class Class_Settings_Mismatch
        Public Use As Boolean = True
        Public Distances As Integer = 5 'the number of mismatches used are calculated as follows: Mismatches = MismatchDistances / ProbeSize
        Public Replicates As Integer = 1

    End Class
    ''' <summary>
    ''' Distance, Count and Replicates have no initializer, so they start at 0: GetProbeSet makes no
    ''' windows and SaveProbes writes none until Count and Replicates are set. Use5p and Use3p name
    ''' probe ends, which GetProbeSet maps to upstream or downstream by orientation.
    ''' </summary>
    Public Class Class_Settings_Flanking
        Public Use As Boolean = True
        Public Use5p As Boolean = True
        Public Use3p As Boolean = True
        Public Distance As Integer
        Public FromHPBase As Boolean = False 'else, from the core probe region
        Public Count As Integer
        Public Replicates As Integer
    End Class
    Public Class Class_Settings_Linker
        Public Lnk5 As String = ""
        Public Lnk3 As String = ""
        Public UseLnk5 As Boolean = False
        Public UseLnk3 As Boolean = True
    End Class

    '-------------------------------------------------------------
    Public Class CoreRegion
        ''' <summary>
        ''' A stretch of the source given by a 1-based StartPos and a Size. Positions may fall
        ''' outside 1..length, and Distance and Overlap wrap or clip them according to the
        ''' conformation passed in.
        ''' </summary>
        Public StartPos As Integer
        Public Size As Integer

        Public ReadOnly Property EndPos As Integer
            Get
                Return StartPos + Size - 1
            End Get
        End Property
        ''' <summary>
        ''' Midpoint as a Single, e.g. StartPos 73 with Size 57 gives 101, and with Size 58 gives
        ''' 101.5.
        ''' </summary>
        Public ReadOnly Property Center As Single
            Get
                Return StartPos + (Size - 1) / 2

            End Get
        End Property
        Public Sub New(Optional StartPos As Integer = 1, Optional Size As Integer = 1)
            Me.StartPos = StartPos
            Me.Size = Size
        End Sub
        ''' <summary>
        ''' Counts the bases strictly between two positions. With conformation 1 both are wrapped
        ''' and the shorter way round is taken: SrcLen 100, P1 5, P2 95 give d1 89 and d2 9, so 9
        ''' (bases 96-100 and 1-4). Otherwise both are clamped to 1..SrcLen; adjacent positions give
        ''' 0 and equal ones give -1.
        ''' </summary>
        Public Function Distance(P1 As Integer, P2 As Integer, Conformation As Byte, SrcLen As Integer) As Integer
            Dim ShorterDist As Integer

            If Conformation = 1 Then
                ' For sequences where the ends are connected
                ' Correct positions so that they fall within the boundaries of the sequence length
                ' (e.g. if -10, move by 1 seq length, if larger move by -1 seq length

                If P1 <= 0 Then
                    ' Adds or subtracts whole lengths until the position lands in range, e.g. -250
                    ' with SrcLen 100 becomes 50.
                    While P1 <= 0
                        P1 += SrcLen
                    End While
                ElseIf P1 > SrcLen Then
                    While P1 > SrcLen
                        P1 -= SrcLen
                    End While
                End If

                If P2 <= 0 Then
                    While P2 <= 0
                        P2 += SrcLen
                    End While
                ElseIf P2 > SrcLen Then
                    While P2 > SrcLen
                        P2 -= SrcLen
                    End While
                End If

                Dim d1 As Integer, d2 As Integer
                d1 = Abs(P1 - P2) - 1 ' (minus 1 so overlapping regions return a zero distance)
                d2 = SrcLen - d1 - 2  ' (bypass 2 nucleotides from distance)
                If d1 < d2 Then
                    ShorterDist = d1
                Else
                    ShorterDist = d2
                End If

            Else
                ' For linear sequences
                If P1 < 1 Then
                    P1 = 1
                ElseIf P1 > SrcLen Then
                    P1 = SrcLen

                End If
                If P2 < 1 Then
                    P2 = 1
                ElseIf P2 > SrcLen Then
                    P2 = SrcLen

                End If

                ShorterDist = Abs(P1 - P2) - 1

            End If

            Return ShorterDist

        End Function

        ''' <summary>
        ''' Counts the bases shared by this region and the given one; a negative result means a gap,
        ''' e.g. start 10 size 5 against start 30 size 5 gives 5-(30-10) = -15. GetProbeSet only
        ''' tests whether it is above 0.
        ''' </summary>
        Public Function Overlap(StartPos As Integer, Size As Integer, Conformation As Byte, SrcLen As Integer) As Integer
            Dim MaxOverlap, Overlap2 As Integer
            Dim x1, x2, x3, x4 As Integer

            x1 = Me.StartPos
            x3 = StartPos
            x2 = Me.Size
            x4 = Size

            If Conformation = 1 Then
                ' For sequences where the ends are connected
                ' Overlap can't be bigger than the sequence length
                If x2 >= SrcLen Then
                    ' On a circle, a region covering the whole sequence shares every base of the
                    ' other region, so the other size is returned without looking at positions.
                    Return x4
                ElseIf x4 >= SrcLen Then
                    Return x2
                End If

                ' Correct positions so that they fall within the boundaries of the sequence length
                ' (e.g. if -10, move by 1 seq length, if larger move by -1 seq length

                If x1 <= 0 Then
                    While x1 <= 0
                        x1 += SrcLen
                    End While
                ElseIf x1 > SrcLen Then
                    While x1 > SrcLen
                        x1 -= SrcLen
                    End While
                End If

                If x3 <= 0 Then
                    While x3 <= 0
                        x3 += SrcLen
                    End While
                ElseIf x3 > SrcLen Then
                    While x3 > SrcLen
                        x3 -= SrcLen
                    End While
                End If

            Else
                ' For linear sequences
                If x1 > SrcLen OrElse x3 > SrcLen Then
                    ' Linear: a region starting past the end shares nothing. One starting before 1
                    ' is trimmed to start at 1 and shortened by the bases cut off, e.g. start -4
                    ' size 10 becomes start 1 size 5, and a region trimmed to nothing returns 0.
                    Return 0
                End If

                If x1 < 1 Then
                    x2 += (x1 - 1)
                    x1 = 1
                End If
                If x3 < 1 Then
                    x4 += (x3 - 1)
                    x3 = 1
                End If

                If x2 < 1 Or x4 < 1 Then Return 0

            End If

            ' Make sure x1 is up-stream of x3 (smaller)
            If x1 > x3 Then
                ' Ordering the two regions by start lets one formula serve both argument orders.
                Dim t As Integer
                t = x1
                x1 = x3
                x3 = t
                t = x2
                x2 = x4
                x4 = t
            End If

            ' The first size minus the gap between the starts, capped at the second size: start 10
            ' size 20 against start 25 size 10 gives 20-15 = 5 (bases 25-29).
            MaxOverlap = x2 - (x3 - x1)

            If MaxOverlap > x4 Then
                MaxOverlap = x4

            End If

            ' A later region that runs past the end of a circular sequence can meet the earlier
            ' one through its wrapped part. With SrcLen 100, start 1 size 10 against start 95 size
            ' 10, the plain overlap is 10-94 = -84 but the wrapped one is 95+10-1-100-0 = 4 (bases
            ' 1-4), so 4 is returned.
            If Conformation = 1 AndAlso (x3 + x4 - 1) > SrcLen Then
                ' Also calculate overlap due to the fact the sequence is circularly bound
                Overlap2 = x3 + x4 - 1 - SrcLen - (x1 - 1) ' i.e. Regions extends past the end of the seq. Therefore compute overlap on the star using the extended size of region.
                If Overlap2 > x2 Then Overlap2 = x2

                ' Return the overlap which includes the confromation bind of the sequence
                If Overlap2 > MaxOverlap Then
                    MaxOverlap = Overlap2
                End If
            End If

            Return MaxOverlap

        End Function


    End Class

    ' Probe region class
    Public Class ProbeTemplate
        ''' <summary>
        ''' One oligo: a named window on the source with an orientation. GetSequence reads its
        ''' bases, and the mismatched and scrambled variants are derived from that same read.
        ''' </summary>
        Public Name As String = ""
        Public Orientation As Byte = 0                ' Orientation of probe [0=RevComp, 1=AsIs]
        Public StartPos As Integer = 1                 ' 1-based position relative to small number
        Public Size As Integer = 1                    ' Size of probe
        Public ReadOnly Property EndPos As Integer
            Get
                Return StartPos + Size - 1
            End Get
        End Property
        ''' <summary>
        ''' Takes an inclusive end, e.g. 10 and 39 give StartPos 10 and Size 30, with an empty name
        ''' and orientation 0.
        ''' </summary>
        Public Sub New(StartPos As Integer, EndPos As Integer)
            Me.New("", 0, StartPos, EndPos - StartPos + 1)
        End Sub
        Public Sub New(Optional Name As String = "", Optional Orientation As Byte = 0, Optional StartPos As Integer = 1, Optional Size As Integer = 1)
            Me.Name = Name
            Me.Orientation = Orientation
            Me.StartPos = StartPos
            Me.Size = Size
        End Sub

        ''' <summary>
        ''' Returns the read unchanged for a negative MismatchDistances and an empty string when the
        ''' window yields no bases; otherwise it passes the read to ArrayOligos.MismatchOligo with
        ''' StartFromEnd.
        ''' </summary>
        Public Function GetMismatchedSequence(VMF As RensaTraFile, MismatchDistances As Integer, Optional StrictSize As Boolean = False, Optional StartFromEnd As Boolean = False) As String
            Dim Sequence As String, Mismatched As String

            Sequence = GetSequence(VMF, StrictSize)

            If MismatchDistances < 0 Then
                Return Sequence
            End If

            If Sequence <> "" Then
                Mismatched = ArrayOligos.MismatchOligo(Sequence, MismatchDistances, StartFromEnd)
            Else
                Mismatched = Sequence
            End If
            Return Mismatched

        End Function
        ''' <summary>
        ''' Reads the window and hands the read to ArrayOligos.ScrambleOligo; an empty read is
        ''' returned as is.
        ''' </summary>
        Public Function GetScrambledSequence(VMF As RensaTraFile, MismatchDistances As Integer, Optional StrictSize As Boolean = False) As String

            Dim Sequence As String, Scrambled As String

            Sequence = GetSequence(VMF, StrictSize)
            If Sequence <> "" Then
                Scrambled = ArrayOligos.ScrambleOligo(GetSequence(VMF, StrictSize))

            Else
                Scrambled = Sequence
            End If

            Return Scrambled

        End Function


        ''' <summary>
        ''' For conformation 1 the start is wrapped into range and the read continues from base 1
        ''' when it passes the end, so it has Size bases; for a linear sequence the window is
        ''' clipped at both ends. Orientation 0 sends the read through RevCompSeq, and the result is
        ''' upper-cased.
        ''' </summary>
        Public Function GetSequence(VMF As RensaTraFile, Optional StrictSize As Boolean = False) As String
            Dim StartPos, Size As Integer
            Dim Sequence As String
            Sequence = ""
            StartPos = Me.StartPos
            Size = Me.Size
            Dim MirSeqSize As Integer

            MirSeqSize = VMF.SequenceSize

            If VMF.Properties.Conformation = 1 Then
                'In case of a circular sequence:
                ' Correct positions so that they fall within the boundaries of the sequence length
                ' (e.g. if -10, move by 1 seq length, if larger move by -1 seq length
                If StartPos <= 0 Then
                    While StartPos <= 0
                        StartPos += MirSeqSize
                    End While
                ElseIf StartPos > MirSeqSize Then
                    While StartPos > MirSeqSize
                        StartPos -= MirSeqSize
                    End While

                End If
                ' if size fits within sequence, make one call and exit
                While True
                    ' With a sequence of 100, start 95 and size 10, the first pass takes bases
                    ' 95-100 (6), size drops to 4 and start resets to 1, and the second pass takes
                    ' bases 1-4. A size above the sequence length just takes more passes.
                    If StartPos + Size - 1 <= MirSeqSize Then
                        ' Extract sequence
                        Sequence += VMF.Sequence().Substring(StartPos - 1, Size)
                        Exit While
                    Else
                        Sequence += VMF.Sequence().Substring(StartPos - 1, MirSeqSize - StartPos + 1)
                        Size -= (MirSeqSize - StartPos + 1)
                        StartPos = 1

                    End If
                End While

            Else
                ' In case of a linear sequence
                ' Correct positions so that they fall within the boundaries of the sequence length

                If StartPos < 1 Then
                    ' A start before 1 shortens the window by the bases that fall off, e.g. start
                    ' -4 size 30 keeps bases 1-25; a window wholly outside the sequence gives an
                    ' empty string.
                    Size += StartPos - 1
                    StartPos = 1
                End If
                If StartPos > MirSeqSize OrElse Size <= 0 Then
                    Return ""
                End If

                ' Extract sequence
                If StartPos + Size - 1 <= MirSeqSize Then
                    ' A window running past the end is cut at the last base, giving a shorter
                    ' read.
                    Sequence = VMF.Sequence().Substring(StartPos - 1, Size)
                Else
                    Sequence = VMF.Sequence().Substring(StartPos - 1, MirSeqSize - StartPos + 1)
                End If

            End If

            If Orientation = 0 Then ' Then revcomp
                Sequence = RevCompSeq(Sequence)

            End If
            Sequence = Sequence.ToUpper
            ' Compares against the field Me.Size, not the trimmed local, so any clipped read comes
            ' back empty; SaveProbes relies on this to drop partial probes.
            If StrictSize AndAlso Sequence.Length <> Me.Size Then
                Return ""

            End If

            Return Sequence


        End Function

    End Class


    ''' <summary>
    ''' Holds all probes for hairpins of one orientation. The build order is hairpins, then core
    ''' regions, then probe sets; each step builds the one before it on demand when its array is
    ''' Nothing and keeps its result for later calls.
    ''' </summary>
    Public Class ProbeCollection
        Public Parent As HairpinArray_DesignClass
        Public ReadOnly Property RensaTraFile As RensaTraFile
            Get
                Return Parent.RensaTraFile
            End Get
        End Property
        Public ReadOnly Property Settings As ArraySettings
            Get
                Return Parent.Settings
            End Get
        End Property
        '----------------------------------------------

        Public Hairpins As RensaTraFile.Hairpin()
        ''' <summary>
        ''' CoreRegions and ProbeSets run parallel to Hairpins: index x in each refers to the same
        ''' hairpin.
        ''' </summary>
        Public CoreRegions As CoreRegion()
        Public ProbeSets As ProbeSet()
        Public Orientation As Byte

        '-------------------------------------------------------------

        Public Sub New(MyParent As HairpinArray_DesignClass, Orientation As Byte)
            ' Orientation picks which of the file's hairpins this collection takes and decides
            ' probe placement in BuildCoreRegions and GetProbeSet.
            Parent = MyParent
            Me.Orientation = Orientation

        End Sub
        Public Function HairpinCount() As Integer
            If IsNothing(Hairpins) Then Return 0
            Return Hairpins.Length

        End Function
        Public Function ProbeSetCount() As Integer
            If IsNothing(ProbeSets) Then Return 0
            Return ProbeSets.Length

        End Function
        ''' <summary>
        ''' Keeps the filtered hairpins whose Orientation matches this collection and sorts them by
        ''' ApexPosAbs, so neighbouring indices are neighbouring hairpins along the sequence;
        ''' GetProbeSet's walk over nearby core regions depends on this order. With no match,
        ''' Hairpins stays Nothing.
        ''' </summary>
        Public Sub BuildHairpins()

            Hairpins = Nothing

            Dim HpCount As Integer
            Dim Hp As RensaTraFile.Hairpin
            Dim Key() As Single
            For x = 0 To RensaTraFile.FiltHairpinCount - 1
                Hp = RensaTraFile.FiltHairpins(x)
                If Hp.Orientation = Orientation Then
                    HpCount += 1
                    ReDim Preserve Hairpins(HpCount - 1)
                    ' HairpinCount reads Hairpins.Length, already grown to HpCount on the line
                    ' above, so the key array grows in step with Hairpins.
                    ReDim Preserve Key(HairpinCount - 1)

                    Hairpins(HpCount - 1) = Hp
                    Key(HpCount - 1) = Hp.ApexPosAbs
                End If

            Next

            ' Array.Sort with a key array reorders Hairpins by the apex keys.
            If HpCount > 0 Then Array.Sort(Key, Hairpins)

        End Sub

        ''' <summary>
        ''' Builds one core region per hairpin from ProbeSize, FromLoop and the offsets; GetProbeSet
        ''' later puts one probe of ProbeSize at each end of the region.
        ''' </summary>
        Public Sub BuildCoreRegions()
            If IsNothing(Hairpins) Then
                BuildHairpins()
                If IsNothing(Hairpins) Then Exit Sub

            End If

            Dim Hp As RensaTraFile.Hairpin
            Dim x, p1, Center, ProbeSize As Integer
            Dim LoopOnly As Boolean
            Dim Offset5p, Offset3p As Integer
            ProbeSize = Settings.ProbeSize
            LoopOnly = Settings.Probes.FromLoop
            Offset5p = Settings.Probes.Offset5p
            Offset3p = Settings.Probes.Offset3p
            CoreRegions = Nothing
            ReDim Preserve CoreRegions(HairpinCount - 1)
            For x = 0 To HairpinCount - 1
                Hp = Hairpins(x)
                If LoopOnly Then
                    ' Loop mode, size ApexSize + 2*ProbeSize - Offset5p + Offset3p. Orientation 0
                    ' starts ProbeSize-1 bases before the absolute ApexOpenPos, moved on by
                    ' Offset5p, and orientation 1 starts from ApexClosePos, moved back by
                    ' Offset3p. With defaults (30, 2, 0), ApexSize 10 and ApexOpenPos at 100, the
                    ' region is 73 to 140.
                    p1 = Hp.ApexSize + 2 * ProbeSize - Offset5p + Offset3p
                    If Orientation = 0 Then
                        Center = Hp.ToAbsolutePosition(Hp.ApexOpenPos) - ProbeSize + 1 + (Offset5p)
                    Else
                        Center = Hp.ToAbsolutePosition(Hp.ApexClosePos) - ProbeSize + 1 - (Offset3p)

                    End If

                Else
                    ' Apex mode ignores the loop: with defaults the size is 60-1-2+0 = 57, and for
                    ' orientation 0 with ApexPosAbs 100 the start is 100-29+2 = 73, so the region
                    ' is 73 to 129.
                    p1 = 2 * ProbeSize - 1 - Offset5p + Offset3p
                    If Orientation = 0 Then
                        Center = Hp.ApexPosAbs - ProbeSize + 1 + Offset5p
                    Else
                        Center = Hp.ApexPosAbs - ProbeSize + 1 - Offset3p

                    End If
                End If


                ' The value named Center becomes the region's StartPos and p1 its Size.
                CoreRegions(x) = New CoreRegion(Center, p1)

            Next

        End Sub

        ''' <summary>
        ''' Builds the set for hairpin HPindex: two core probes at the ends of its core region and,
        ''' when flanking is on, up to Flanking.Count windows upstream and downstream. The windows
        ''' step away one probe length at a time and stay within UpCore or DownCore (500) bases of
        ''' the core.
        ''' </summary>
        Public Function GetProbeSet(HPindex As Integer)
            If IsNothing(CoreRegions) Then
                BuildCoreRegions()
                If IsNothing(CoreRegions) Then Return Nothing
            End If

            Dim x1Core, x3Core As Integer   'The probe and flanking region bounds
            Dim SrcLen As Integer           ' The sequence length
            Dim Ovlp As Integer
            Dim Conf As Byte                ' The conformation type

            Dim UpCore As Integer = 500
            Dim DownCore As Integer = 500
            Dim Probe1, Probe2 As ProbeTemplate
            Dim ProbeSize As Integer
            Dim PSP As New ProbeSet(Me)
            Dim Hp As RensaTraFile.Hairpin


            Dim Fl5Count, Fl3Count As Integer

            Dim CRgn As CoreRegion

            SrcLen = RensaTraFile.SequenceSize
            Conf = RensaTraFile.Properties.Conformation
            ProbeSize = Settings.ProbeSize

            Fl5Count = 0
            Fl3Count = 0
            Hp = Hairpins(HPindex)
            CRgn = CoreRegions(HPindex)

            If Orientation = 0 Then
                ' Orientation 0: the 5' probe starts at the core start and the 3' probe ends at
                ' the core end, so for core 73-129 and size 30 they are 73-102 and 100-129.
                ' Orientation 1 swaps the roles, so in both cases Probe1 is the upstream probe and
                ' Probe2 the downstream one.
                PSP.Probe5p = New ProbeTemplate(Hp.Name & "_5p", Orientation, CRgn.StartPos, Settings.ProbeSize)
                PSP.Probe3p = New ProbeTemplate(Hp.Name & "_3p", Orientation, CRgn.EndPos - Settings.ProbeSize + 1, Settings.ProbeSize)
                Probe1 = PSP.Probe5p
                Probe2 = PSP.Probe3p
                If Settings.Controls.Flanking.Use Then
                    If Settings.Controls.Flanking.Use5p Then Fl5Count = Settings.Controls.Flanking.Count
                    If Settings.Controls.Flanking.Use3p Then Fl3Count = Settings.Controls.Flanking.Count


                End If

            Else
                PSP.Probe3p = New ProbeTemplate(Hp.Name & "_3p", Orientation, CRgn.StartPos, Settings.ProbeSize)
                PSP.Probe5p = New ProbeTemplate(Hp.Name & "_5p", Orientation, CRgn.EndPos - Settings.ProbeSize + 1, Settings.ProbeSize)
                Probe1 = PSP.Probe3p
                Probe2 = PSP.Probe5p
                If Settings.Controls.Flanking.Use Then

                    ' Because Probe1 is the 3' probe here, the 3' flag sets the upstream count and
                    ' the 5' flag the downstream count.
                    If Settings.Controls.Flanking.Use3p Then Fl5Count = Settings.Controls.Flanking.Count
                    If Settings.Controls.Flanking.Use5p Then Fl3Count = Settings.Controls.Flanking.Count


                End If

            End If
            ' FromHPBase measures flanking from the hairpin's own ends; the checks below still
            ' keep the windows outside the core probes.
            If Settings.Controls.Flanking.FromHPBase Then
                x1Core = Hp.StartPos
                x3Core = Hp.EndPos
            Else
                x1Core = Probe1.StartPos
                x3Core = Probe2.EndPos

            End If

            If x1Core > Probe1.StartPos Then x1Core = Probe1.StartPos
            ' The first upstream window ends Distance bases before x1Core: x1Core 73, Distance 0
            ' and size 30 give a window from 44 to 73.
            Dim x1Flank5 As Integer = x1Core - Settings.Controls.Flanking.Distance - ProbeSize + 1
            ' Calc the first window from 3'end of the core probe region
            If x3Core < Probe2.EndPos Then x3Core = Probe2.EndPos
            ' The first downstream window starts Distance bases after x3Core, e.g. 129 + 5 = 134.
            Dim x3Flank3 As Integer = x3Core + Settings.Controls.Flanking.Distance

            'NOTE: Note in case of a linear sequence, upstream regions do not span the arbitrary "begging" of the sequence array. The same is for the other end (downstream).
            ' In the case of circular sequences the upstream and downstream spans the arbitrary start (end) of the sequence.

            Dim Im, Fl As Integer
            'NOTE: The distance between the core regions must be larger than the size of an probe to accommodate for a flanking region. (+1 core base)
            Dim kK As Integer

            ' Each pass places one upstream window; on a linear sequence the loop ends once the
            ' window would start before base 1.
            For Im = 1 To Fl5Count

                If x1Flank5 < 1 AndAlso Conf = 0 Then Exit For
                ' Keeps shifting window until either the first hp is found or until the distance is further than the probesize
                kK = HPindex - 1

                ' Walks back over earlier core regions, wrapping to the last one when circular and
                ' stopping at HPindex or a linear start. A window overlapping a region is moved to
                ' end at that region's StartPos - 1, and the walk stops once a region lies more
                ' than UpCore bases away.
                Do
                    If kK < 0 AndAlso Conf = 1 Then kK = CoreRegions.Length - 1
                    If kK < 0 OrElse kK = HPindex Then Exit Do

                    ' If the core overlaps a flanking region, adjust window to not extend into it
                    Ovlp = CoreRegions(kK).Overlap(x1Flank5, Settings.ProbeSize, Conf, SrcLen)
                    If Ovlp > 0 Then x1Flank5 = CoreRegions(kK).StartPos - ProbeSize

                    ' If the upstream region is greater than 500nt, there is no need to search any further
                    If CRgn.Distance(CRgn.StartPos, CoreRegions(kK).StartPos + Settings.ProbeSize, Conf, SrcLen) > UpCore Then Exit Do

                    kK -= 1
                Loop

                ' Fl is the gap between the core start and the window start; past UpCore the
                ' window is dropped and the loop ends.
                Fl = CRgn.Distance(CRgn.StartPos, x1Flank5, Conf, SrcLen)
                If Fl > UpCore Then Exit For
                ' Names carry the pass number only when several windows are asked for, e.g.
                ' hp7_5pFl_1 and hp7_5pFl_2 for Count 2 on orientation 0.
                If Settings.Controls.Flanking.Count > 1 Then
                    Dim Name As String
                    Name = Probe1.Name & "Fl_" & Im


                    PSP.AddFlanking(Name, Orientation, x1Flank5, Settings.ProbeSize)
                Else

                    PSP.AddFlanking(Probe1.Name & "Fl", Orientation, x1Flank5, Settings.ProbeSize)
                End If
                ' Ends the loop if the next window would reach past UpCore; otherwise the window
                ' moves up one probe length, so windows tile without gaps, e.g. starts 44 then 14.
                If Fl + Settings.ProbeSize > UpCore Then Exit For
                ' Shift the window upstream by one probe
                x1Flank5 -= Settings.ProbeSize
            Next


            ' Mirrors the upstream loop: on a linear sequence it ends once the window would run
            ' past the last base.
            For Im = 1 To Fl3Count
                If (x3Flank3 + ProbeSize - 1 > SrcLen AndAlso Conf = 0) Then Exit For
                ' Keeps shifting window until either the first hp is found or until the distance is further than the probesize
                kK = HPindex + 1

                ' Walks forward over later core regions, wrapping to 0 when circular. A window
                ' overlapping one is moved to start right after that region's end, and the walk
                ' stops once a region's end lies more than DownCore bases beyond this core's end.
                Do
                    If kK > CoreRegions.Length - 1 AndAlso Conf = 1 Then kK = 0
                    If kK > CoreRegions.Length - 1 OrElse kK = HPindex Then Exit Do


                    ' If the core overlaps a flanking region, adjust window to not extend into it
                    Ovlp = CoreRegions(kK).Overlap(x3Flank3, ProbeSize, Conf, SrcLen)
                    If Ovlp > 0 Then x3Flank3 = CoreRegions(kK).EndPos + 1

                    ' If the downstream region is greater than 500nt, there is no need to search any further
                    If CRgn.Distance(CRgn.EndPos, CoreRegions(kK).EndPos + 1, Conf, SrcLen) > DownCore Then Exit Do
                    kK += 1

                Loop

                ' Gap between the core end and the window start, measured like the upstream one.
                Fl = CRgn.Distance(CRgn.EndPos, x3Flank3, Conf, SrcLen)
                If Fl > DownCore Then Exit For
                If Settings.Controls.Flanking.Count > 1 Then

                    PSP.AddFlanking(Probe2.Name & "Fl_" & Im, Orientation, x3Flank3, ProbeSize)
                Else

                    PSP.AddFlanking(Probe2.Name & "Fl", Orientation, x3Flank3, ProbeSize)
                End If
                ' Ends the loop if the next window would reach past DownCore; otherwise windows
                ' advance one probe length and tile downstream.
                If Fl + ProbeSize > DownCore Then Exit For
                ' Shift the window downstream by one probe
                x3Flank3 += ProbeSize

            Next

            Return PSP

        End Function
        ''' <summary>
        ''' Fills ProbeSets with one set per core region, index for index. The array is cleared
        ''' first so a rebuild keeps no old sets, but existing core regions are reused.
        ''' </summary>
        Public Sub BuildProbeSets()
            If IsNothing(CoreRegions) Then
                BuildCoreRegions()
                If IsNothing(CoreRegions) Then Exit Sub
            End If

            Dim ProbeSize As Integer = Settings.ProbeSize

            ProbeSets = Nothing
            ReDim Preserve ProbeSets(HairpinCount - 1)

            For x = 0 To CoreRegions.Length - 1
                ProbeSets(x) = GetProbeSet(x)
            Next

        End Sub

    End Class
    ''' <summary>
    ''' Holds the probes made for one hairpin: two core probes and a growing list of flanking
    ''' windows.
    ''' </summary>
    Public Class ProbeSet
        Public ProbeCollection As ProbeCollection

        Public Probe5p As ProbeTemplate 'Probe
        Public Probe3p As ProbeTemplate 'Probe
        Public Flanking As ProbeTemplate()
        Public Sub New(Parent As ProbeCollection)
            Me.ProbeCollection = Parent
        End Sub

        Public Function FlankingCount() As Integer
            If IsNothing(Flanking) Then Return 0
            Return Flanking.Length

        End Function

        ''' <summary>
        ''' Grows Flanking by one on each call, creating it on the first, and returns the new
        ''' template.
        ''' </summary>
        Public Function AddFlanking(Optional Name As String = "", Optional Orientation As Byte = 0, Optional StartPos As Integer = 1, Optional Size As Integer = 1, Optional Mismatches As Integer = 0, Optional Scramble As Boolean = False) As ProbeTemplate

            If IsNothing(Flanking) Then
                ReDim Preserve Flanking(0)
            Else
                ReDim Preserve Flanking(Flanking.Length)
            End If
            Flanking(Flanking.Length - 1) = New ProbeTemplate(Name, Orientation, StartPos, Size)


            Return Flanking(Flanking.Length - 1)
        End Function
    End Class


End Class
