''' <summary>
''' Keeps a collection of hairpins, each a dot-bracket fold string with its sequence and optional
''' MIR regions, and derives structural statistics for each hairpin and for the whole collection.
''' One StatisticSettings object per file is handed to every hairpin added through AddHairpin, and
''' its setters drop cached statistics so they are rebuilt on their next read. A hairpin's
''' statistics are computed on a masked copy of its fold string: GetAbsFoldStr reduces a
''' multi-branch structure to one branch, SizeFoldStr optionally limits its size, and FindBulges
''' supplies the bulges counted in a table of (size difference, total size) cells. Reading
''' HairpinFile.Statistics then maps every hairpin's table into one layout sized by the largest
''' bulge values and turns it into a histogram over hairpins, so the cell-count loops,
''' BStats_GetIndex and BStats_GetSpecs have to enumerate cells in the same order.
''' </summary>
Public Class HairpinFile
    Private Name_Val As String
    Private FileName_Val As String
    Private Path_Val As String
    ''' <summary>
    ''' Nothing until the first AddHairpin; HairpinCount reports that state as 0 and the Statistics
    ''' getter builds nothing while it holds.
    ''' </summary>
    Private Hairpins_Val() As Hairpin
    ''' <summary>
    ''' Cached file-level statistics; Nothing marks them as stale, which AddHairpin and the
    ''' StatisticSettings setters use to force a rebuild on the next read.
    ''' </summary>
    Private Statistics_Val As Hairpins_Statistics
    Private StatSettings_Val As StatisticSettings

    Public Property StatSettings() As StatisticSettings
        Get
            ' Created on first read with its ParentFile back-reference set, because the settings
            ' setters clear statistics through ParentFile; an object passed to the setter below
            ' keeps whatever ParentFile it already holds.
            If IsNothing(StatSettings_Val) Then
                StatSettings_Val = New StatisticSettings
                StatSettings_Val.ParentFile = Me
            End If
            Return StatSettings_Val
        End Get
        Set(ByVal value As StatisticSettings)
            StatSettings_Val = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Name_Val
        End Get
        Set(ByVal value As String)
            Name_Val = value
        End Set
    End Property
    Public Property FileName() As String
        Get
            Return FileName_Val
        End Get
        Set(ByVal value As String)
            FileName_Val = value
        End Set
    End Property
    Public Property Path() As String
        Get
            Return Path_Val
        End Get
        Set(ByVal value As String)
            Path_Val = value
        End Set
    End Property
    Public Property Hairpins() As Hairpin()
        Get
            Return Hairpins_Val
        End Get
        Set(ByVal value As Hairpin())
            Hairpins_Val = value
        End Set
    End Property

    Public Property Statistics() As Hairpins_Statistics
        Get
            ' Built lazily and cached; it stays Nothing while there are no hairpins, since
            ' SetStats walks the Hairpins array by UBound and needs the array to exist.
            If IsNothing(Statistics_Val) AndAlso Not IsNothing(Hairpins) Then
                Statistics_Val = New Hairpins_Statistics
                ' Settings go in before SetStats, which reads StatSett_AbsNumbers to choose
                ' between raw counts and percentages; CountMax 0 starts the count dimension with a
                ' single column that SetStats widens as needed.
                Statistics_Val.StatSettings = StatSettings
                Statistics_Val.Hairpins = Hairpins
                ' SetStats reads each hairpin's Statistics, which builds any per-hairpin
                ' statistics not yet cached, so this first read drives the whole per-hairpin
                ' computation as well.
                Statistics_Val.SetStats(0)
            End If
            Return Statistics_Val
        End Get
        Set(ByVal value As Hairpins_Statistics)
            Statistics_Val = value
        End Set
    End Property

    ''' <summary>
    ''' Appends one slot and fills it with SetHP, or with a new empty Hairpin when none is given,
    ''' then returns the stored object so the caller can fill it in place.
    ''' </summary>
    Public Overridable Function AddHairpin(Optional ByVal SetHP As Hairpin = Nothing)
        Dim NewHP As Hairpin
        If IsNothing(Hairpins) Then
            ReDim Hairpins(0)
        Else
            ' ReDim Preserve keeps the existing hairpins; each call allocates a new array one slot
            ' longer and copies the old entries into it.
            ReDim Preserve Hairpins(UBound(Hairpins) + 1)
        End If
        NewHP = New Hairpin
        If Not IsNothing(SetHP) Then
            NewHP = SetHP
        End If
        ' Every hairpin added here shares this one settings object, so a change made through any
        ' of them reaches all of them and the file; the getter is used so the object exists with
        ' ParentFile set.
        NewHP.StatSettings = StatSettings
        Hairpins(UBound(Hairpins)) = NewHP
        ' A new hairpin can change the file-wide maxima and counts, so the cached table is dropped
        ' and rebuilt on the next Statistics read.
        Statistics_Val = Nothing
        Return Hairpins(UBound(Hairpins))
    End Function

    Public Function HairpinCount() As Integer
        If IsNothing(Hairpins) Then Return 0
        Return UBound(Hairpins) + 1
    End Function

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy: the clone shares the Hairpins array, the settings
    ''' object and any cached statistics with this file.
    ''' </summary>
    Public Function Clone()
        Return Me.MemberwiseClone
    End Function

    ''' <summary>
    ''' Shared statistics parameters for one file and its hairpins. Each value setter compares the
    ''' new value with the stored one before assigning it, and only a real change clears cached
    ''' results, so assigning the same value keeps the caches.
    ''' </summary>
    Public Class StatisticSettings
        Private ParentFile_Val As HairpinFile
        Private StatSett_Changed_Val As Boolean
        Private StatSettHP_Changed_Val As Boolean

        Private StatSett_AbsNumbers_Val As Boolean
        Private StatSett_MaxStemSize_Val As Integer
        Private StatSett_MaxHPSize_Val As Integer
        Private StatSett_NormLen_Val As Integer
        Private StatSett_SizeLim_Val As Integer
        Private StatSett_SizeLimMode_Val As Integer

        ''' <summary>
        ''' Back-reference used by the erase helpers; it must be set before any setter below
        ''' receives a different value, since those helpers dereference it.
        ''' </summary>
        Public Property ParentFile() As HairpinFile
            Get
                Return ParentFile_Val
            End Get
            Set(ByVal value As HairpinFile)
                ParentFile_Val = value
            End Set
        End Property

        ''' <summary>
        ''' Passed as MaxLen to SizeFoldStr by Hairpin_Statistics.SetStats when both it and
        ''' StatSett_SizeLimMode are above 0; a change clears file and hairpin statistics because
        ''' the masked fold string they are built on changes.
        ''' </summary>
        Public Property StatSett_SizeLim() As Integer
            Get
                Return StatSett_SizeLim_Val
            End Get
            Set(ByVal value As Integer)
                If value <> StatSett_SizeLim_Val Then
                    EraseStats()
                End If
                StatSett_SizeLim_Val = value
            End Set
        End Property
        ''' <summary>
        ''' Zero turns size limiting off; a value n above 0 reaches SizeFoldStr as Sizemode n - 1,
        ''' so 1 selects the whole-span test, 2 the span without the apex loop, 3 the longer arm and
        ''' 4 the shorter arm.
        ''' </summary>
        Public Property StatSett_SizeLimMode() As Integer
            Get
                Return StatSett_SizeLimMode_Val
            End Get
            Set(ByVal value As Integer)
                If value <> StatSett_SizeLimMode_Val Then
                    EraseStats()
                End If
                StatSett_SizeLimMode_Val = value
            End Set
        End Property

        Public Property StatSett_AbsNumbers() As Boolean
            Get
                Return StatSett_AbsNumbers_Val
            End Get
            Set(ByVal value As Boolean)
                ' A change clears only the file-level table: Hairpins_Statistics.SetStats uses
                ' this flag to switch between counts and percentages, while the per-hairpin tables
                ' are kept.
                If value <> StatSett_AbsNumbers_Val Then
                    EraseFileStats()
                End If
                StatSett_AbsNumbers_Val = value
            End Set
        End Property

        Public Property StatSett_MaxStemSize() As Integer
            Get
                Return StatSett_MaxStemSize_Val
            End Get
            Set(ByVal value As Integer)
                If value <> StatSett_MaxStemSize_Val Then
                    EraseStats()
                End If
                StatSett_MaxStemSize_Val = value
            End Set
        End Property
        Public Property StatSett_MaxHPSize() As Integer
            Get
                Return StatSett_MaxHPSize_Val
            End Get
            Set(ByVal value As Integer)
                If value <> StatSett_MaxHPSize_Val Then
                    EraseStats()
                End If
                StatSett_MaxHPSize_Val = value
            End Set
        End Property

        ''' <summary>
        ''' Read by Hairpin_Statistics.SetStats as NormLen / StemSize to weight each bulge; 0 leaves
        ''' each bulge weighted 1. A change clears both levels because the per-hairpin counts
        ''' change.
        ''' </summary>
        Public Property StatSett_NormLen() As Integer
            Get
                Return StatSett_NormLen_Val
            End Get
            Set(ByVal value As Integer)
                If value <> StatSett_NormLen_Val Then
                    EraseStats()
                End If
                StatSett_NormLen_Val = value
            End Set
        End Property
        ''' <summary>
        ''' Clears the file table first and then every hairpin's table; both are rebuilt lazily by
        ''' their Statistics getters.
        ''' </summary>
        Private Function EraseStats()
            EraseFileStats()
            EraseHPStats()
        End Function
        Private Function EraseFileStats()
            ' Assigning Nothing through the property lets the next HairpinFile.Statistics read
            ' rebuild the table.
            ParentFile_Val.Statistics = Nothing
        End Function

        Private Function EraseHPStats()
            ' A file with no hairpins has nothing to clear; For Each over a Nothing array would
            ' throw.
            If Not IsNothing(ParentFile_Val.Hairpins) Then
                For Each HP As Hairpin In ParentFile_Val.Hairpins
                    HP.Statistics = Nothing
                Next
            End If
        End Function

    End Class
    ''' <summary>
    ''' File-wide bulge table built from every hairpin's Hairpin_Statistics. SetStats fills
    ''' BulgeMaxDiff, BulgeMaxSize and BulgeStats.
    ''' </summary>
    Public Class Hairpins_Statistics
        ''' <summary>
        ''' Set by the owner before SetStats; read for StatSett_AbsNumbers.
        ''' </summary>
        Public StatSettings As StatisticSettings
        ''' <summary>
        ''' Must not be Nothing when SetStats runs, because its loops run from 0 to
        ''' UBound(Hairpins).
        ''' </summary>
        Public Hairpins() As Hairpin

        ''' <summary>
        ''' Largest bulge size difference and largest total bulge size over all hairpins; together
        ''' they fix how many cells the table has and where each (difference, size) pair sits.
        ''' </summary>
        Public BulgeMaxDiff As Integer
        Public BulgeMaxSize As Integer

        Public StemSize() As Integer
        Public MaxHelix() As Integer
        Public MaxHelixLeft() As Integer
        Public MaxHelixRight() As Integer

        Public MinHelix() As Integer
        Public MinHelixLeft() As Integer
        Public MinHelixRight() As Integer

        ''' <summary>
        ''' Two-dimensional Object table after SetStats: the first index is a bulge cell, the second
        ''' a per-hairpin count, and each entry holds how many hairpins, or what percentage of them,
        ''' had exactly that count in that cell.
        ''' </summary>
        Public BulgeStats
        Public PerGCStats() As Single
        Public SizeStats() As Single
        Public PercPaired() As Single
        Public TLoopPos() As Single
        Public TLoopSize() As Single
        Public MirMaxDist() As Single
        Public MirMinDist() As Single
        ''' <summary>
        ''' Builds BulgeStats in three passes: gather the file-wide maxima, histogram every
        ''' hairpin's re-addressed counts, then normalise. CountMax only sets the starting width of
        ''' the count dimension; larger counts widen it.
        ''' </summary>
        Public Function SetStats(Optional ByVal CountMax As Integer = 0)

            Dim Pos As Integer
            Dim Sum As Integer

            Dim HpInd As Integer
            Dim HpBulgeStats
            Dim SizeInd As Integer

            Dim SizeL As Integer
            Dim BulgeL As Integer
            Dim BulgeSizeT As Integer
            Dim BulgeInd As Integer
            Dim BCount As Integer
            Dim BCountArr() As Integer
            Dim MaxSize As Integer
            Dim Specs

            Dim BulgeStats(,) As Object
            Dim HPCount As Integer

            Dim Ind As Integer
            Dim SizeS As Integer

            ' Pass one: each hairpin's BulgeMaxDiff and BulgeMaxSize go through CompVals in mode 1
            ' into Sum and MaxSize, both starting at 0, and the results become the file-wide
            ' maxima.
            For Pos = 0 To UBound(Hairpins)
                If Not IsNothing(Hairpins(Pos).Statistics) Then
                    CompVals(Hairpins(Pos).Statistics.BulgeMaxDiff, Sum, 1, 0)
                    CompVals(Hairpins(Pos).Statistics.BulgeMaxSize, MaxSize, 1, 0)
                End If
            Next
            BulgeMaxSize = MaxSize
            BulgeMaxDiff = Sum
            ' Counts the cells of the layout: difference 0 allows the even sizes 2 to MaxSize, and
            ' each difference d above 0 allows sizes d, d+2 and so on up to MaxSize, which is
            ' Int((MaxSize - d) / 2) + 1 cells. With MaxSize 4 and Sum 2 this gives 2 + 2 + 2 = 6
            ' cells; with no bulges anywhere Ind stays 0 and the table has no rows.
            For Pos = 0 To Sum
                Ind = Ind + Int((MaxSize - Pos) / 2)
                If Pos > 0 Then
                    Ind = Ind + 1
                End If
            Next

            ' Starts with CountMax + 1 columns; BCountArr holds one hairpin's counts, one slot per
            ' file-wide cell.
            ReDim BulgeStats(Ind - 1, CountMax)
            ReDim BCountArr(Ind - 1)
            HPCount = 0
            For HpInd = 0 To UBound(Hairpins) 'Get the Stats
                HpBulgeStats = Hairpins(HpInd).Statistics.BulgeStats
                HPCount += 1
                ' Cleared for every hairpin, so a hairpin without bulge statistics contributes a
                ' count of 0 to every cell instead of being left out of the histogram.
                ReDim BCountArr(Ind - 1)
                If Not IsNothing(HpBulgeStats) Then
                    ' A hairpin's own table is laid out by its own BulgeMaxDiff and BulgeMaxSize,
                    ' so the same position can mean a different (difference, size) cell in another
                    ' hairpin; each entry is therefore re-addressed into the file-wide layout.
                    BulgeL = Hairpins(HpInd).Statistics.BulgeMaxDiff
                    BulgeSizeT = Hairpins(HpInd).Statistics.BulgeMaxSize
                    For SizeInd = 0 To UBound(HpBulgeStats)
                        BCount = HpBulgeStats(SizeInd)
                        ' Stats_GetSpecs gets the one-based cell number and this hairpin's
                        ' BulgeMaxSize; its two results, with the file-wide MaxSize, go to
                        ' Stats_GetIndex, whose one-based result places the count in BCountArr.
                        Specs = Stats_GetSpecs(SizeInd + 1, BulgeSizeT)
                        SizeS = Specs(0)
                        SizeL = Specs(1)
                        BulgeInd = Stats_GetIndex(SizeS, SizeL, MaxSize)
                        BCountArr(BulgeInd - 1) = BCount
                    Next
                End If
                For SizeInd = 0 To UBound(BCountArr)
                    ' The count dimension is the last one, the only dimension ReDim Preserve may
                    ' change, and grows to fit the largest count seen: a count of 3 needs columns
                    ' 0 to 3.
                    If BCountArr(SizeInd) > UBound(BulgeStats, 2) Then
                        ReDim Preserve BulgeStats(Ind - 1, BCountArr(SizeInd))
                    End If
                    ' Entries start as Nothing, which late-bound addition treats as 0, so the
                    ' first hit stores 1. Example: if two of five hairpins have count 1 in cell 0,
                    ' BulgeStats(0, 1) ends at 2.
                    BulgeStats(SizeInd, BCountArr(SizeInd)) += 1
                Next
            Next
            ' The divisor is the number of hairpins, including those without bulges; each hairpin
            ' adds exactly one hit per cell, so each row sums to HPCount, or to about 100 after
            ' rounding in percent mode.
            HPCount = UBound(Hairpins) + 1
            For SizeInd = 0 To UBound(BulgeStats, 1)
                For HpInd = 0 To UBound(BulgeStats, 2)
                    ' Percent mode rounds to two decimals: 1 hit out of 4 hairpins gives 25, 1 out
                    ' of 3 gives 33.33.
                    If Not StatSettings.StatSett_AbsNumbers Then
                        BulgeStats(SizeInd, HpInd) = Math.Round(100 * (BulgeStats(SizeInd, HpInd) / HPCount), 2)
                    Else
                        ' Count mode keeps raw numbers and only turns cells that no hairpin
                        ' reached into 0, so readers see numbers rather than Nothing.
                        If IsNothing(BulgeStats(SizeInd, HpInd)) Then
                            BulgeStats(SizeInd, HpInd) = 0
                        End If
                    End If
                Next
            Next
            Me.BulgeStats = BulgeStats
        End Function
        Public Function ResetStats()

        End Function
    End Class
    Partial Public Class Hairpin
        ''' <summary>
        ''' Hairpin data: a dot-bracket fold string in which each '(' pairs with a later ')' and '.'
        ''' is unpaired, the matching sequence, MIR regions, lazily found bulges and lazily built
        ''' statistics. Positions throughout are one-based character positions, as InStr and Mid
        ''' use.
        ''' </summary>
        Private Name_Val As String
        ''' <summary>
        ''' Shared with the owning file when added through HairpinFile.AddHairpin;
        ''' Hairpin_Statistics.SetStats reads the size-limit settings through it on every run, so it
        ''' must be set before Statistics is read.
        ''' </summary>
        Private StatSettings_Val As StatisticSettings
        Private ID_Val As String
        Private FoldString_Val As String
        Private Sequence_Val As String
        Private Bulges_Val() As Bulge
        Private MIRs_Val() As MIR
        ''' <summary>
        ''' Cached statistics; Nothing makes the Statistics getter build them, and the file settings
        ''' clear it when a relevant value changes.
        ''' </summary>
        Private Statistics_Val As Hairpin_Statistics
        Private Energy_Val As Single

        ''' <summary>
        ''' A named region of the hairpin's sequence, given by inclusive one-based StartPos and
        ''' EndPos.
        ''' </summary>
        Public Class MIR
            Private Name_Val As String
            Private StartPos_Val As Integer
            Private EndPos_Val As Integer

            Public Property Name() As String
                Get
                    Return Name_Val
                End Get
                Set(ByVal value As String)
                    Name_Val = value
                End Set
            End Property

            Public Property StartPos() As Integer 'first position of MIR. IS counted by 1
                Get
                    Return StartPos_Val
                End Get
                Set(ByVal value As Integer)
                    StartPos_Val = value
                End Set
            End Property
            Public Property EndPos() As Integer
                Get
                    Return EndPos_Val
                End Get
                Set(ByVal value As Integer)
                    EndPos_Val = value
                End Set
            End Property

            ''' <summary>
            ''' Copies every field; a MIR holds only a string and two integers, so the copy can be
            ''' changed without touching the original.
            ''' </summary>
            Public Function Clone()
                Return Me.MemberwiseClone
            End Function

            ''' <summary>
            ''' Inclusive length: StartPos 5 and EndPos 26 give 22.
            ''' </summary>
            Public Function Size() As Integer
                Return EndPos - StartPos + 1
            End Function

        End Class

        Partial Public Class Hairpin_Statistics
            ''' <summary>
            ''' Fold string the statistics were computed on, after any multi-branch masking and size
            ''' limiting in SetStats; the StatHP_ methods, SetMirStats and SetMirDistances read it,
            ''' so SetStats must run first.
            ''' </summary>
            Public StatFoldStr As String
            ''' <summary>
            ''' The parent's sequence as it stood when SetStats ran; it is not masked.
            ''' </summary>
            Public StatSeqStr As String
            Private BulgeMaxDiff_Val As Integer
            Private BulgeMaxSize_Val As Integer
            Private BulgeStats_Val
            ''' <summary>
            ''' Set by Hairpin.Statistics before SetStats; MIR, bulge, sequence and settings reads
            ''' all go through it.
            ''' </summary>
            Public ParentHP As Hairpin
            Public PerGC As Single
            Public Size As Integer
            Public PercPaired As Single
            Public TLoopPos As Single
            Public TLoopSize As Integer

            Private MirMaxStartDist_Val As Integer
            Private MirMinStartDist_Val As Integer
            Private MirMinEndDist_Val As Integer
            Private MirMaxEndDist_Val As Integer
            ''' <summary>
            ''' Outer stem pair and apex pair of the stem chosen around the first MIR, filled
            ''' together by SetMirStats.
            ''' </summary>
            Public MirStemStart_Val As Integer
            Public MirStemEnd_Val As Integer
            Public MirStemApexOpen_Val As Integer
            Public MirStemApexClose_Val As Integer

            Private Mir_PercGC_Val As Single
            Private Mir_PercPaired_Val As Single
            Private Mir_Paired_Val As Integer
            Private Mir_UnPaired_Val As Integer

            Public Property Mir_PercGC() As Single
                Get
                    Return Mir_PercGC_Val
                End Get
                Set(ByVal value As Single)
                    Mir_PercGC_Val = value
                End Set
            End Property
            Public Property Mir_PercPaired() As Single
                Get
                    Return Mir_PercPaired_Val
                End Get
                Set(ByVal value As Single)
                    Mir_PercPaired_Val = value
                End Set
            End Property
            Public Property Mir_Paired() As Integer
                Get
                    Return Mir_Paired_Val
                End Get
                Set(ByVal value As Integer)
                    Mir_Paired_Val = value
                End Set
            End Property
            Public Property Mir_UnPaired() As Integer
                Get
                    Return Mir_UnPaired_Val
                End Get
                Set(ByVal value As Integer)
                    Mir_UnPaired_Val = value
                End Set
            End Property

            ''' <summary>
            ''' A stored 0 counts as not computed, so SetMirStats runs on the first read; it sets
            ''' all four stem values at once, so the other three getters then find theirs set. A
            ''' value that is truly 0 is recomputed on every read.
            ''' </summary>
            Public Property MirStemApexOpen() As Integer
                Get
                    If MirStemApexOpen_Val = Nothing Then
                        SetMirStats()
                    End If
                    Return MirStemApexOpen_Val
                End Get
                Set(ByVal value As Integer)
                    MirStemApexOpen_Val = value
                End Set
            End Property
            Public Property MirStemApexClose() As Integer
                Get
                    If MirStemApexClose_Val = Nothing Then
                        SetMirStats()
                    End If
                    Return MirStemApexClose_Val
                End Get
                Set(ByVal value As Integer)
                    MirStemApexClose_Val = value
                End Set
            End Property
            Public Property MirStemStart() As Integer
                Get
                    If MirStemStart_Val = Nothing Then
                        SetMirStats()
                    End If
                    Return MirStemStart_Val
                End Get
                Set(ByVal value As Integer)
                    MirStemStart_Val = value
                End Set
            End Property
            Public Property MirStemEnd() As Integer
                Get
                    If MirStemEnd_Val = Nothing Then
                        SetMirStats()
                    End If
                    Return MirStemEnd_Val
                End Get
                Set(ByVal value As Integer)
                    MirStemEnd_Val = value
                End Set
            End Property

            Public Property BulgeMaxDiff() As Integer
                Get
                    Return BulgeMaxDiff_Val
                End Get
                Set(ByVal value As Integer)
                    BulgeMaxDiff_Val = value
                End Set
            End Property
            Public Property BulgeMaxSize() As Integer
                Get
                    Return BulgeMaxSize_Val
                End Get
                Set(ByVal value As Integer)
                    BulgeMaxSize_Val = value
                End Set
            End Property
            Public Property BulgeStats()
                Get
                    Return BulgeStats_Val
                End Get
                Set(ByVal value)
                    BulgeStats_Val = value
                End Set
            End Property

            ''' <summary>
            ''' Same lazy scheme as the stem getters, applied only when the parent has MIRs; a
            ''' distance that works out to 0 makes SetMirDistances run again on each read.
            ''' </summary>
            Public Property MirMaxStartDist() As Integer 'Are being set in subs
                Get
                    If MirMaxStartDist_Val = Nothing AndAlso Not IsNothing(ParentHP.MIRs) Then
                        SetMirDistances()
                    End If
                    Return MirMaxStartDist_Val
                End Get
                Set(ByVal value As Integer)
                    MirMaxStartDist_Val = value
                End Set
            End Property
            Public Property MirMinStartDist() As Integer
                Get
                    If MirMinStartDist_Val = Nothing AndAlso Not IsNothing(ParentHP.MIRs) Then
                        SetMirDistances()
                    End If
                    Return MirMinStartDist_Val
                End Get
                Set(ByVal value As Integer)
                    MirMinStartDist_Val = value
                End Set
            End Property
            Public Property MirMinEndDist() As Integer
                Get
                    If MirMinEndDist_Val = Nothing AndAlso Not IsNothing(ParentHP.MIRs) Then
                        SetMirDistances()
                    End If
                    Return MirMinEndDist_Val
                End Get
                Set(ByVal value As Integer)
                    MirMinEndDist_Val = value
                End Set
            End Property
            Public Property MirMaxEndDist() As Integer
                Get
                    If MirMaxEndDist_Val = Nothing AndAlso Not IsNothing(ParentHP.MIRs) Then
                        SetMirDistances()
                    End If
                    Return MirMaxEndDist_Val
                End Get
                Set(ByVal value As Integer)
                    MirMaxEndDist_Val = value
                End Set
            End Property

            ''' <summary>
            ''' Counts from the apex '(' to its ')' inclusive, so the two bases of the closing pair
            ''' belong to the loop: apex open 20 and apex close 27 give 8.
            ''' </summary>
            Public Function MirStem_TLoopSize()
                Return MirStemApexClose - MirStemApexOpen + 1
            End Function
            ''' <summary>
            ''' Stem span minus that loop size, so the closing pair is counted in the loop rather
            ''' than the stem.
            ''' </summary>
            Public Function MirStem_StemSize()
                Return MirStem_Size() - MirStem_TLoopSize()
            End Function

            Public Function MirStem_Size()
                Return MirStemEnd - MirStemStart + 1
            End Function
            ''' <summary>
            ''' Uses IntSize of the parent's stored fold string, the span from its first '(' to its
            ''' last ')', rather than the MIR stem, then removes the MIR stem's loop size.
            ''' </summary>
            Public Function MirStem_PreMirStemSize()
                Return ParentHP.IntSize - MirStem_TLoopSize()
            End Function

            Public Function MirStem_BulgeCnt()
                If IsNothing(ParentHP.Bulges) Then Return 0
                Dim Bulges
                Bulges = MirStem_Bulges()
                If IsNothing(Bulges) Then Return 0
                Return UBound(Bulges) + 1
            End Function
            ''' <summary>
            ''' Keeps bulges whose left side lies between MirStemStart and MirStemApexOpen and whose
            ''' right side lies between MirStemApexClose and MirStemEnd, that is, bulges inside the
            ''' MIR stem. Returns Nothing rather than an empty array when none match, which
            ''' MirStem_BulgeCnt turns into 0.
            ''' </summary>
            Public Function MirStem_Bulges()
                If IsNothing(ParentHP.Bulges) Then Return Nothing
                Dim BulgeL() As Bulge
                Dim BulgeCount As Integer
                For Each HPBulge As Bulge In ParentHP.Bulges
                    If HPBulge.LOpen >= MirStemStart AndAlso HPBulge.RClose <= MirStemEnd _
                        AndAlso HPBulge.LClose <= MirStemApexOpen AndAlso HPBulge.ROpen >= MirStemApexClose Then
                        BulgeCount += 1
                        If IsNothing(BulgeL) Then
                            ReDim BulgeL(BulgeCount - 1)
                        Else
                            ReDim Preserve BulgeL(BulgeCount - 1)
                        End If
                        BulgeL(BulgeCount - 1) = HPBulge
                    End If
                Next
                Return BulgeL
            End Function

            ''' <summary>
            ''' Plain mean of the two arm percentages, so a short arm weighs as much as a long one:
            ''' 40 and 60 give 50 whatever the arm lengths.
            ''' </summary>
            Public Function MirStem_GCPercent()
                Return (MirStem_GCPercentLeft() + MirStem_GCPercentRight()) / 2
            End Function
            ''' <summary>
            ''' The left arm runs from MirStemStart to MirStemApexOpen inclusive and the right arm
            ''' from MirStemApexClose to MirStemEnd; each slice of the parent sequence goes to
            ''' PercGC.
            ''' </summary>
            Public Function MirStem_GCPercentLeft()
                Dim St As String
                St = Mid(ParentHP.Sequence, MirStemStart, MirStemApexOpen - MirStemStart + 1)
                Dim dt
                dt = PercGC(St)
                Return dt
            End Function
            Public Function MirStem_GCPercentRight()
                Dim St As String
                St = Mid(ParentHP.Sequence, MirStemApexClose, MirStemEnd - MirStemApexClose + 1)
                Dim dt
                dt = PercGC(St)
                Return PercGC(St)
            End Function

            Public Function MirStem_PairedPercentRight()
                Dim Paired As Object = MirStem_PairedRight()
                Dim UnPaired As Object = MirStem_UnPairedRight()
                Return Math.Round(100 * (Paired / (Paired + UnPaired)), 0)
            End Function
            Public Function MirStem_PairedPercentLeft()
                Dim Paired As Object = MirStem_PairedLeft()
                Dim UnPaired As Object = MirStem_UnPairedLeft()
                Return Math.Round(100 * (Paired / (Paired + UnPaired)), 0)
            End Function
            ''' <summary>
            ''' Paired and unpaired counts are divided as Object values, giving a fractional result
            ''' before rounding: 18 paired and 6 unpaired give 75. The left and right variants above
            ''' apply the same formula to one arm.
            ''' </summary>
            Public Function MirStem_PairedPercent()
                Dim Paired As Object = MirStem_Paired()
                Dim UnPaired As Object = MirStem_UnPaired()
                Return Math.Round(100 * (Paired / (Paired + UnPaired)), 0)
            End Function
            Public Function MirStem_Paired() As Integer
                Return MirStem_PairedLeft() + MirStem_PairedRight()
            End Function
            ''' <summary>
            ''' Counts every character of the slice that is not '.', reading the parent's stored
            ''' fold string at positions found on StatFoldStr; masking keeps lengths, so the
            ''' positions refer to the same characters.
            ''' </summary>
            Public Function MirStem_PairedLeft() As Integer
                Dim Sub_Seq As String
                Sub_Seq = Mid(ParentHP.FoldString, MirStemStart, MirStemApexOpen - MirStemStart + 1)
                Return Len(Sub_Seq.Replace(".", ""))
            End Function
            Public Function MirStem_PairedRight() As Integer
                Dim Sub_Seq As String
                Sub_Seq = Mid(ParentHP.FoldString, MirStemApexClose, MirStemEnd - MirStemApexClose + 1)
                Return Len(Sub_Seq.Replace(".", ""))
            End Function
            Public Function MirStem_UnPaired() As Integer
                Return MirStem_UnPairedLeft() + MirStem_UnPairedRight()
            End Function
            ''' <summary>
            ''' Counts what is left after removing '(' and ')', so for a slice of only '(', ')' and
            ''' '.' paired plus unpaired equals the slice length.
            ''' </summary>
            Public Function MirStem_UnPairedLeft() As Integer
                Dim Sub_Seq As String
                Sub_Seq = Mid(ParentHP.FoldString, MirStemStart, MirStemApexOpen - MirStemStart + 1)
                Return Len(Sub_Seq.Replace("(", "").Replace(")", ""))
            End Function
            Public Function MirStem_UnPairedRight() As Integer
                Dim Sub_Seq As String
                Sub_Seq = Mid(ParentHP.FoldString, MirStemApexClose, MirStemEnd - MirStemApexClose + 1)
                Return Len(Sub_Seq.Replace("(", "").Replace(")", ""))
            End Function

            ''' <summary>
            ''' Finds the stem around the first MIR only, MIRs(0); other MIRs do not affect it.
            ''' Whether that MIR starts before the statistics apex decides whether the stem is
            ''' traced from the left arm or the right arm.
            ''' </summary>
            Public Sub SetMirStats()
                Dim ApexOpen As Integer
                Dim ApexClose As Integer
                Dim SStemStart As Integer
                Dim SStemEnd As Integer

                If Not IsNothing(ParentHP.MIRs) Then
                    ' MIR on the left arm: the stem starts at the first '(' at or after the MIR
                    ' start and the apex pair is the last '(' at or before the MIR end, so the
                    ' stem is clipped to the MIR's span; the closing positions are what
                    ' FindPartner returns for those two.
                    If ParentHP.MIRs(0).StartPos < StatHP_ApexOpen() Then
                        SStemStart = InStr(ParentHP.MIRs(0).StartPos, StatFoldStr, "(")
                        SStemEnd = FindPartner(SStemStart, StatFoldStr)
                        ApexOpen = InStrRev(StatFoldStr, "(", ParentHP.MIRs(0).EndPos)
                        ApexClose = FindPartner(ApexOpen, StatFoldStr)
                    Else
                        ' MIR on the right arm, the mirror case: the last ')' at or before the MIR
                        ' end is the stem end, and the first ')' found from two positions before
                        ' the MIR start is the apex close.
                        SStemEnd = InStrRev(StatFoldStr, ")", ParentHP.MIRs(0).EndPos)
                        SStemStart = FindPartner(SStemEnd, StatFoldStr)
                        ApexClose = InStr(ParentHP.MIRs(0).StartPos - 2, StatFoldStr, ")")
                        ApexOpen = FindPartner(ApexClose, StatFoldStr)
                    End If
                Else
                    ' Without MIRs the stem is taken from the statistics apex outward: the search
                    ' starts 22 positions left of the apex '(', clamped to 1, and the first '('
                    ' found becomes the stem start. Apex open 30 starts the search at 8; apex open
                    ' 10 starts it at 1.
                    ApexOpen = StatHP_ApexOpen()
                    ApexClose = StatHP_ApexClose()
                    SStemStart = ApexOpen - 22 '(22 > 20NT SearchLength, as 20 will be searched for)
                    If SStemStart < 1 Then SStemStart = 1
                    SStemStart = InStr(SStemStart, StatFoldStr, "(")
                    SStemEnd = FindPartner(SStemStart, StatFoldStr)
                End If

                MirStemStart_Val = SStemStart
                MirStemEnd_Val = SStemEnd
                MirStemApexOpen_Val = ApexOpen
                MirStemApexClose_Val = ApexClose
            End Sub

            ''' <summary>
            ''' Settings are read live through the parent hairpin, so these accessors reflect the
            ''' file's current StatisticSettings rather than values captured when SetStats ran.
            ''' </summary>
            Public Function StatSett() As StatisticSettings
                Return ParentHP.StatSettings
            End Function
            Public Function AbsNumbers() As Boolean
                Return StatSett.StatSett_AbsNumbers
            End Function
            Public Function MaxStemSize() As Integer
                Return StatSett.StatSett_MaxStemSize
            End Function

            Public Function MaxHPSize() As Integer
                Return StatSett.StatSett_MaxHPSize
            End Function
            Public Function NormLen() As Integer
                Return StatSett.StatSett_NormLen
            End Function
            Public Function SizeLim() As Integer
                Return StatSett.StatSett_SizeLim
            End Function
            Public Function SizeLimMode() As Integer
                Return StatSett.StatSett_SizeLimMode
            End Function
            ''' <summary>
            ''' Measures every MIR from the apex of StatFoldStr, counting from the apex base on the
            ''' MIR's own side: left-arm MIRs from the apex '(' and right-arm MIRs from the apex
            ''' ')'. Start distances measure the MIR end farther from the apex and end distances the
            ''' nearer end, so both arms give comparable numbers.
            ''' </summary>
            Public Sub SetMirDistances(Optional ByVal ReportMode As Integer = 0) 'DIstances for each mir, all mirs. 
                If IsNothing(ParentHP.MIRs) Then Exit Sub
                Dim MinStartDist As Integer = 0
                Dim MaxStartDist As Integer = 0
                Dim MinEndDist As Integer = 0
                Dim MaxEndDist As Integer = 0

                Dim ApexOpen As Integer = InStrRev(StatFoldStr, "(", InStr(StatFoldStr, ")"))
                Dim ApexClose As Integer = InStr(InStrRev(StatFoldStr, "("), StatFoldStr, ")")

                For Each HPMir As MIR In ParentHP.MIRs
                    ' Left-arm example: apex '(' at 40 and a MIR at 15..36 give a start distance
                    ' of 25 and an end distance of 4.
                    If HPMir.StartPos < ApexOpen Then
                        CompVals(ApexOpen - HPMir.StartPos, MinStartDist, 3, 0)
                        CompVals(ApexOpen - HPMir.StartPos, MaxStartDist, 1, 0)
                        CompVals(ApexOpen - HPMir.EndPos, MinEndDist, 3, 0)
                        CompVals(ApexOpen - HPMir.EndPos, MaxEndDist, 1, 0)
                    Else
                        ' Right-arm example: apex ')' at 47 and a MIR at 51..72 give 72 - 47 = 25
                        ' and 51 - 47 = 4, matching the left-arm measures.
                        CompVals(HPMir.EndPos - ApexClose, MinStartDist, 3, 0) 'we use max and min, as there could be several MIRs in one Hairpin..
                        CompVals(HPMir.EndPos - ApexClose, MaxStartDist, 1, 0)
                        CompVals(HPMir.StartPos - ApexClose, MinEndDist, 3, 0)
                        CompVals(HPMir.StartPos - ApexClose, MaxEndDist, 1, 0)
                    End If

                Next
                ' All four results are stored together, so one call satisfies every distance
                ' getter.
                MirMinStartDist_Val = MinStartDist
                MirMaxStartDist_Val = MaxStartDist
                MirMinEndDist_Val = MinEndDist
                MirMaxEndDist_Val = MaxEndDist

            End Sub

            Sub SetStats(Optional ByVal OverrideStatFoldstr As String = "")
                'The point of routine is to account the PerGC, Size, PercPairedRegions (PercPaired = Paired Nt/UnpairedNt (2) Nt
                'Include GC in the central cross as part of the left arm
                'Create a temporary object to work with
                Dim TmpHP As New Hairpin
                ' An override is used as given; Hairpin.Statistics passes one only when its length
                ' equals the stored fold string, which keeps positions aligned with the sequence.
                If OverrideStatFoldstr <> "" Then
                    'Was a new statistics foldstring given?
                    TmpHP.FoldString = OverrideStatFoldstr
                Else
                    TmpHP.FoldString = ParentHP.FoldString
                End If
                TmpHP.Sequence = ParentHP.Sequence
                ' A multi-branch string is replaced by the parent's masked fold string when one is
                ' found. Masking keeps the length, so positions still match the sequence.
                If TmpHP.FoldStrIsAbs = False Then
                    'Returns the absolute Fold String with the outermost regions outside the outtermost hairpins masked
                    Dim tmpAbsStr = ParentHP.GetAbsFoldStr(0, 0, 0, False)
                    ' GetAbsFoldStr masks the parent's stored fold string, not an override, and
                    ' returns Nothing when no branch holds every MIR, in which case the
                    ' multi-branch string is kept.
                    If IsNothing(tmpAbsStr) = False Then TmpHP.FoldString = tmpAbsStr
                End If
                ' SizeLimMode n goes in as Sizemode n - 1 with Trim False, so the limited string
                ' keeps its length. And evaluates both sides, so both settings are read on every
                ' run and StatSettings must be set.
                If SizeLimMode > 0 And SizeLim > 0 Then
                    'If size limit mode is > 0 then apply absolute trimfoldstr, if not... there is no need to use it, because it should already be absolute.
                    TmpHP.FoldString = TmpHP.SizeFoldStr(SizeLim, 0, 0, SizeLimMode - 1, False)
                End If
                ' Stored for the StatHP_ methods, SetMirStats and SetMirDistances; StatSeqStr is
                ' the parent sequence unchanged.
                StatFoldStr = TmpHP.FoldString
                StatSeqStr = TmpHP.Sequence

                'Supresses the masked regions by only including nucleotides that have no dot in the fold string
                'Start by setting the PerGC as an absolute value
                'Total GC / (LArmSize+TLoopSize)+RargSize
                Dim tmpStrGC As String = UCase(RNAtoDNA(TmpHP.Sequence(False).Replace(">", "").Replace("<", "")))
                'GC in paired regions = (G) % Paired. Size of arms in regards to the size of the molecule... what percentage do the arms constitute
                Dim tmpStrGCAT As String = tmpStrGC.Replace("A", "").Replace("T", "")
                ' Every character left after removing A and T is counted, over the whole sequence
                ' string. The ratio is rounded to two decimals before scaling: 9 of 21 gives 0.43,
                ' then 43.
                PerGC = Math.Round((Len(tmpStrGCAT) / Len(tmpStrGC)), 2) * 100

                'Set Hairpin PercPaired...
                'The percentage of paired Nt in relation to the unpaired nt in the hairpin group...
                Dim tmpStr = Mid(TmpHP.FoldString, TmpHP.IntStart, TmpHP.ApexOpenPos - TmpHP.IntStart + 1) & Mid(TmpHP.FoldString, TmpHP.ApexClosePos, TmpHP.IntEnd - TmpHP.ApexClosePos + 1)
                ' Share of non-dot positions in those arms, rounded before scaling: 10 of 12 on
                ' the left and 8 of 12 on the right give 18 of 24, so 75.
                PercPaired = Math.Round(Len(tmpStr.Replace(".", "")) / Len(tmpStr), 2) * 100
                'Used for filtering purposes...
                If TmpHP.FoldStrIsAbs = False OrElse IsNothing(ParentHP.Bulges) = True Then
                    'If no bulges or not a symetric hairpin structure then set the statistics to null...
                    BulgeStats = Nothing
                    BulgeMaxDiff = 0
                    BulgeMaxSize = 0
                Else
                    ' The modifier is NormLen divided by StemSize of the masked string; with
                    ' NormLen 0 it stays 1.
                    Dim tmpNormModifier As Double = 1
                    If IsNothing(NormLen) = False AndAlso NormLen <> 0 Then
                        '(Absolute Length/Stem Size)...
                        tmpNormModifier = NormLen / TmpHP.StemSize
                    End If
                    Dim tmpX1 As Integer = 0
                    Dim tmpX2 As Integer = 0
                    ' The maxima come from ParentHP.Bulges, found by FindBulges on the parent's
                    ' own masked fold string rather than on the size-limited TmpHP string; they
                    ' fix this hairpin's table layout through ResizeStats and BStats_GetIndex.
                    For Each cBulge As Hairpin.Bulge In ParentHP.Bulges
                        CompVals(cBulge.SizeDiff, tmpX1, 1, Nothing)
                        CompVals(cBulge.SizeT, tmpX2, 1, Nothing)
                    Next cBulge
                    BulgeMaxDiff = tmpX1
                    BulgeMaxSize = tmpX2
                    'When processing, we had to use LineList as the first variable
                    'When processing this line, we do it by hairpin not by size
                    'Manage size of Bulge 
                    '(Size of Structure) 
                    ResizeStats()
                    ' ResizeStats has just sized BulgeStats to the cell count for these maxima, so
                    ' every bulge's one-based index fits after subtracting 1.
                    Dim tXIndex As Integer
                    ' Each bulge adds Math.Round(tmpNormModifier, 0) to its cell, and Math.Round
                    ' sends halves to the even integer: a modifier of 1.5 adds 2, 0.5 adds 0 and
                    ' 0.25 adds 0. Cells start as Nothing and take the first addition as their
                    ' value.
                    For Each cBulge As Hairpin.Bulge In ParentHP.Bulges
                        'Length would be the size of the max bulge size minus the local level size... minus the local level diff size, divided by two
                        tXIndex = BStats_GetIndex(cBulge.SizeDiff, cBulge.SizeT)
                        'Decided to use modifier when calculating
                        '1 - 200 = 0 count 
                        '201 - 400 = 0.5 count
                        '401 - 600 = 1 count
                        'Normalized values have integers in base 200
                        BulgeStats(tXIndex - 1) += Math.Round(tmpNormModifier * 1, 0)
                    Next cBulge
                End If
            End Sub
            ''' <summary>
            ''' Positions on StatFoldStr: for '..((((...))))..' StatHP_Start is 3, StatHP_End 13,
            ''' StatHP_ApexOpen 6 and StatHP_ApexClose 10.
            ''' </summary>
            Public Function StatHP_Start() As Integer
                Return InStr(StatFoldStr, "(")
            End Function
            Public Function StatHP_End() As Integer
                Return InStrRev(StatFoldStr, ")")
            End Function
            ''' <summary>
            ''' ApexOpen is the last '(' before the first ')' and ApexClose the first ')' after the
            ''' last '('; on a single stem they form the loop's closing pair, while on a
            ''' multi-branch string they belong to the first and the last loop.
            ''' </summary>
            Public Function StatHP_ApexOpen() As Integer
                Return InStrRev(StatFoldStr, "(", InStr(StatFoldStr, ")"))
            End Function
            Public Function StatHP_ApexClose() As Integer
                Return InStr(InStrRev(StatFoldStr, "("), StatFoldStr, ")")
            End Function
            ''' <summary>
            ''' Example above: 13 - 3 + 1 = 11.
            ''' </summary>
            Public Function StatHP_Size() As Integer
                Return StatHP_End() - StatHP_Start() + 1
            End Function
            ''' <summary>
            ''' Arms include the apex bases: 6 - 3 + 1 = 4 in the example above.
            ''' </summary>
            Public Function StatHP_LeftArmSize() As Integer
                Return StatHP_ApexOpen() - StatHP_Start() + 1
            End Function
            Public Function StatHP_RightArmSize() As Integer
                Return StatHP_End() - StatHP_ApexClose() + 1
            End Function
            ''' <summary>
            ''' Distance of ApexPosPerc from the balanced 50: a left arm of 8 and a right arm of 4
            ''' give ApexPosPerc 67 and ApexPosAssym 17.
            ''' </summary>
            Public Function ApexPosAssym() As Integer
                Return Math.Abs(50 - ApexPosPerc())
            End Function
            Public Function ApexPosPerc() As Integer
                ' Left arm 6 and right arm 6 give 600/12, so 50, and ApexPosAssym is 0.
                Return Math.Round(100 * (StatHP_LeftArmSize() / (StatHP_LeftArmSize() + StatHP_RightArmSize())), 0)
            End Function
            ''' <summary>
            ''' Arm length difference as a share of both arms: 8 and 4 give round(400 / 12) = 33.
            ''' </summary>
            Public Function ArmAssym() As Integer
                Return Math.Round(100 * (Math.Abs(StatHP_LeftArmSize() - StatHP_RightArmSize()) / (StatHP_LeftArmSize() + StatHP_RightArmSize())), 0)
            End Function

            ''' <summary>
            ''' SupressMirs True returns the whole stored sequence lower-cased.
            ''' </summary>
            Public Function StatHP_Sequence(Optional ByVal SupressMirs As Boolean = False)
                If SupressMirs Then
                    Return LCase(StatSeqStr)
                Else
                    Return StatSeqStr
                End If
            End Function
            ''' <summary>
            ''' Keeps bulges whose outer left pair is at or after the first '(' and whose outer
            ''' right pair is at or before the last ')' of StatFoldStr, so bulges in masked or
            ''' size-limited flanks drop out; Nothing when none match.
            ''' </summary>
            Public Function StatBulges()
                If IsNothing(ParentHP.Bulges) Then Return Nothing
                Dim BulgesL() As Bulge
                For Each HPBulge As Bulge In ParentHP.Bulges
                    If HPBulge.LOpen >= StatHP_Start() AndAlso HPBulge.RClose <= StatHP_End() Then
                        If IsNothing(BulgesL) Then
                            ReDim BulgesL(0)
                        Else
                            ReDim Preserve BulgesL(UBound(BulgesL) + 1)
                        End If
                        BulgesL(UBound(BulgesL)) = HPBulge
                    End If
                Next
                Return BulgesL
            End Function
            Public Function Calc_PercPaired()

            End Function
            Public Function SettChanged() As Boolean

            End Function
            ''' <summary>
            ''' Same cell count as Stats_GetIndCount and as the Ind loop in
            ''' Hairpins_Statistics.SetStats, built from this hairpin's maxima; ElCnt does not enter
            ''' the result, and Bound starts as Nothing, which the first addition treats as 0.
            ''' </summary>
            Public Function Stats_GetBounds(ByVal ElCnt As Integer)
                Dim Bound
                For Pos As Integer = 0 To BulgeMaxDiff
                    Bound += Int((BulgeMaxSize - Pos) / 2)
                    If Pos > 0 Then
                        Bound += 1
                    End If
                Next
                Return Bound
            End Function

            Private Function Stats_GetIndCount() As Integer
                Dim Bound
                For Pos As Integer = 0 To BulgeMaxDiff
                    Bound += Int((BulgeMaxSize - Pos) / 2)
                    If Pos > 0 Then
                        Bound += 1
                    End If
                Next
                Return Bound
            End Function
            ''' <summary>
            ''' Sizes BulgeStats to exactly the cell count, keeping existing entries when it already
            ''' exists; a count of 0 gives an empty array. The resize goes through a local that is
            ''' then assigned back.
            ''' </summary>
            Public Function ResizeStats()
                Dim IndCnt As Object = Stats_GetIndCount()
                Dim BoArr As Object
                If IsNothing(BulgeStats) Then
                    ReDim BoArr(IndCnt - 1)
                    BulgeStats = BoArr
                Else
                    BoArr = BulgeStats
                    ReDim Preserve BoArr(IndCnt - 1)
                    BulgeStats = BoArr
                End If
            End Function

            ''' <summary>
            ''' Maps a bulge's (SizeDiff, Size) to its one-based cell: the first loop skips the
            ''' cells of every smaller difference, the second counts this difference's sizes up to
            ''' Size in steps of 2. With BulgeMaxSize 4, (0, 2) gives 1, (0, 4) gives 2, (1, 1)
            ''' gives 3, (1, 3) gives 4, (2, 2) gives 5 and (2, 4) gives 6.
            ''' </summary>
            Public Function BStats_GetIndex(ByVal SizeDiff As Integer, ByVal Size As Integer) As Integer 'Returns array index for statistic increase..
                Dim Index As Integer = 0
                For Pos As Integer = 0 To SizeDiff - 1
                    Index += Int((BulgeMaxSize - Pos) / 2)
                    If Pos > 0 Then
                        Index += 1
                    End If
                Next
                ' Sizes for a difference d above 0 start at d, because a total and a difference of
                ' the same two sides have equal parity; difference 0 starts at 2, since a
                ' symmetric bulge has at least one unpaired base on each side.
                If SizeDiff > 0 Then 'ALWAYS ADD UP TO LAST INDEX ELEMENT
                    For Ind As Integer = SizeDiff To Size Step 2
                        Index += 1
                    Next
                Else
                    For Ind As Integer = 2 To Size Step 2
                        Index += 1
                    Next
                End If
                Return Index
            End Function
            ''' <summary>
            ''' Inverse of BStats_GetIndex: walks the cells in the same order and returns {Diff,
            ''' Size} for the one-based Ind. With BulgeMaxSize 4, Ind 3 passes sizes 2 and 4,
            ''' overflows to 6, moves to difference 1 with size 1 and returns {1, 1}.
            ''' </summary>
            Public Function BStats_GetSpecs(ByVal Ind As Integer) 'returns {Diff,Size}
                Dim Size As Integer
                Dim Diff As Integer
                Size = 2
                Diff = 0

                Dim Pos As Integer = 1
                ' With a maximum of 1 no symmetric cell exists, so the walk starts at difference
                ' 1, size 1.
                If BulgeMaxSize = 1 Then
                    Size = 1
                    Diff = 1
                Else
                    Size = 2
                    Diff = 0
                End If
                Pos = 1
                Do
                    If Size > BulgeMaxSize Then
                        Diff += 1
                        Size = Diff
                    End If
                    If Pos = Ind Then Exit Do
                    Pos += 1
                    Size += 2
                Loop

                Dim Specs As Object() = {Diff, Size}
                Return Specs
            End Function

        End Class


        ''' <summary>
        ''' One bulge or interior loop: LOpen and LClose are the paired positions around the
        ''' unpaired run on the left arm, ROpen and RClose those around the run on the right arm,
        ''' with LOpen below LClose and ROpen below RClose. A side without unpaired bases has its
        ''' two positions adjacent.
        ''' </summary>
        Public Class Bulge
            Private LOpen_Val As Integer
            Private LClose_Val As Integer
            Private ROpen_Val As Integer
            Private RClose_Val As Integer

            Public Property LOpen() As Integer
                Get
                    Return LOpen_Val
                End Get
                Set(ByVal value As Integer)
                    LOpen_Val = value
                End Set
            End Property
            Public Property LClose() As Integer
                Get
                    Return LClose_Val
                End Get
                Set(ByVal value As Integer)
                    LClose_Val = value
                End Set
            End Property
            Public Property ROpen() As Integer
                Get
                    Return ROpen_Val
                End Get
                Set(ByVal value As Integer)
                    ROpen_Val = value
                End Set
            End Property
            Public Property RClose() As Integer
                Get
                    Return RClose_Val
                End Get
                Set(ByVal value As Integer)
                    RClose_Val = value
                End Set
            End Property

            ''' <summary>
            ''' Equal unpaired counts on both sides make it symmetric, even when both are 0.
            ''' </summary>
            Public Function BulgeType() As String
                If SizeL() = SizeR() Then
                    Return "Symetric"
                Else
                    Return "Asymetric"
                End If

            End Function
            ''' <summary>
            ''' Difference times total: 2 unpaired bases on the left and none on the right give 2 ×
            ''' 2 = 4; a symmetric bulge gives 0.
            ''' </summary>
            Public Function ASIndex() As Integer
                Return SizeDiff() * SizeT()
            End Function

            ''' <summary>
            ''' Unpaired bases strictly between the two left positions: LOpen 3 and LClose 5 give 1;
            ''' SizeR counts the right side the same way.
            ''' </summary>
            Public Function SizeL() As Integer
                Return LClose() - LOpen() - 1
            End Function
            Public Function SizeR() As Integer
                Return RClose() - ROpen() - 1
            End Function
            Public Function SizeT() As Integer
                Return SizeL() + SizeR()
            End Function

            ''' <summary>
            ''' Absolute difference of the two sides: 3 and 1 give 2 whichever side is larger.
            ''' </summary>
            Public Function SizeDiff() As Integer
                Return Math.Abs(SizeL - SizeR)
            End Function
            Public Function ApexDist() As Single

            End Function
        End Class


        Public Sub New()

        End Sub

        Public Property Energy() As Single
            Get
                Return Energy_Val
            End Get
            Set(ByVal value As Single)
                Energy_Val = value
            End Set
        End Property
        Public Property StatSettings() As StatisticSettings
            Get
                Return StatSettings_Val
            End Get
            Set(ByVal value As StatisticSettings)
                StatSettings_Val = value
            End Set
        End Property
        Public Property ID() As String
            Get
                Return ID_Val
            End Get
            Set(ByVal value As String)
                ID_Val = value
            End Set
        End Property

        ''' <summary>
        ''' Found on first read by FindBulges, which stores its result here; a hairpin without
        ''' bulges keeps Nothing, so the search runs again on every read.
        ''' </summary>
        Public Property Bulges() As Bulge()
            Get
                If IsNothing(Bulges_Val) Then
                    FindBulges(0, True)
                End If
                Return Bulges_Val
            End Get
            Set(ByVal value As Bulge())
                Bulges_Val = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return Name_Val
            End Get
            Set(ByVal value As String)
                Name_Val = value
            End Set
        End Property
        Public Property FoldString() As String
            Get
                Return FoldString_Val
            End Get
            Set(ByVal value As String)
                FoldString_Val = value
            End Set
        End Property
        ''' <summary>
        ''' SupressMirs True returns the whole stored sequence lower-cased rather than only the MIR
        ''' regions.
        ''' </summary>
        Public Overridable Property Sequence(Optional ByVal SupressMirs As Boolean = False) As String
            Get
                If SupressMirs Then
                    Return LCase(Sequence_Val)
                Else
                    Return Sequence_Val
                End If
            End Get
            Set(ByVal value As String)
                Sequence_Val = value
            End Set
        End Property
        Public Property MIRs() As MIR()
            Get
                Return MIRs_Val
            End Get
            Set(ByVal value As MIR())
                MIRs_Val = value
            End Set
        End Property

        ''' <summary>
        ''' An override as long as the stored fold string always rebuilds and replaces the cache;
        ''' any other override, including one of a different length, is ignored and the cached
        ''' statistics are returned or built from the stored fold string.
        ''' </summary>
        Public Property Statistics(Optional ByVal OverrideStatFoldstr As String = "") As Hairpin_Statistics
            Get
                If OverrideStatFoldstr <> "" AndAlso Len(OverrideStatFoldstr) = Len(FoldString_Val) Then
                    Statistics_Val = New Hairpin_Statistics
                    Statistics_Val.ParentHP = Me
                    Statistics_Val.SetStats(OverrideStatFoldstr)
                ElseIf IsNothing(Statistics_Val) Then
                    Statistics_Val = New Hairpin_Statistics
                    Statistics_Val.ParentHP = Me
                    Statistics_Val.SetStats("")
                End If
                Return Statistics_Val
            End Get
            Set(ByVal value As Hairpin_Statistics)
                Statistics_Val = value
            End Set
        End Property
        ''' <summary>
        ''' Spaces are removed in both totals, so they count as neither paired nor unpaired.
        ''' </summary>
        Public Function PairedTotal() As Integer
            Return Len(FoldString.Replace(".", "").Replace(" ", ""))
        End Function
        Public Function UnPairedTotal() As Integer
            Return Len(FoldString.Replace("(", "").Replace(")", "").Replace(" ", ""))
        End Function
        ''' <summary>
        ''' Percentage of paired positions in the stem segment between SPos and EPos, counted over
        ''' both arms. Each end is moved onto the left arm: a left-arm position snaps to a nearby
        ''' '(' (forwards for SPos, backwards for EPos), a right-arm position to the FindPartner
        ''' position of the nearest ')' at or before it, and a loop position to the apex '('.
        ''' </summary>
        Public Function PercPaired(Optional ByVal SPos As Integer = 1, Optional ByVal EPos As Integer = 0) 'count how many () are paired and percentage..
            If EPos = 0 Then EPos = Len(FoldString_Val)
            If SPos <= ApexOpenPos() Then
                SPos = InStr(SPos, FoldString_Val, "(")
            ElseIf SPos >= ApexClosePos() Then
                SPos = FindPartner(InStrRev(FoldString_Val, ")", SPos), FoldString_Val)
            Else
                SPos = ApexOpenPos()
            End If
            If EPos <= ApexOpenPos() Then
                EPos = InStrRev(FoldString_Val, "(", EPos)
            ElseIf EPos >= ApexClosePos() Then
                EPos = FindPartner(InStrRev(FoldString_Val, ")", EPos), FoldString_Val)
                If EPos < SPos Then
                    SPos = EPos : EPos = ApexOpenPos()
                End If
            Else
                EPos = ApexOpenPos()
            End If
            ' Equal ends give 0; reversed ends are swapped so the count runs left to right.
            If SPos = EPos Then Return 0
            If SPos > EPos Then
                Dim ExchPos As Integer = SPos
                SPos = EPos : EPos = ExchPos
            End If
            Dim Paired As Integer = 0
            Dim Unpaired As Integer = 0
            ' Counts '(' in the left segment; each pairs with a ')' on the other arm, hence 2 *
            ' Paired below.
            For Pos As Integer = SPos To EPos
                If Mid(FoldString_Val, Pos, 1) = "(" Then
                    Paired += 1
                End If
            Next
            ' The denominator is the left segment length plus the span between the positions
            ' FindPartner gives for its two ends. Example: a left segment 3..10 holding 6 '(' with
            ' partners at 30 and 22 gives 8 + 9 = 17 and round(1200 / 17) = 71.
            Unpaired = EPos - SPos + 1
            Unpaired += FindPartner(SPos, FoldString_Val) - FindPartner(EPos, FoldString_Val) + 1
            Return Math.Round(100 * (2 * Paired / Unpaired), 0)
        End Function
        ''' <summary>
        ''' Appends NMir, or a new empty MIR, and returns the stored object; cached statistics are
        ''' not cleared, so MIR-based values already computed stay as they were.
        ''' </summary>
        Public Function AddMIR(Optional ByVal NMir As MIR = Nothing)
            If IsNothing(MIRs_Val) Then
                ReDim MIRs_Val(0)
            Else
                ReDim Preserve MIRs_Val(UBound(MIRs_Val) + 1)
            End If
            Dim MIR_L As MIR
            If Not IsNothing(NMir) Then
                MIR_L = NMir
            Else
                MIR_L = New MIR
            End If
            MIRs_Val(UBound(MIRs_Val)) = MIR_L
            Return MIRs_Val(UBound(MIRs_Val))
        End Function
        ''' <summary>
        ''' Shallow copy: the clone shares the MIR objects, the Bulges array, the settings and the
        ''' cached statistics with this hairpin.
        ''' </summary>
        Public Function Clone()
            Return Me.MemberwiseClone
        End Function
        Public Function MIRCount() As Integer
            If IsNothing(MIRs) Then Return 0
            Return UBound(MIRs) + 1
        End Function
        ''' <summary>
        ''' MirSeqInd is a zero-based index into MIRs; the slice starts at the MIR's StartPos and
        ''' runs for its inclusive Size. Nothing is returned when there is no sequence.
        ''' </summary>
        Public Function MIRSequence(ByVal MirSeqInd As Integer)
            If Not IsNothing(Sequence(False)) Then
                Return Mid(Sequence(False), MIRs(MirSeqInd).StartPos, MIRs(MirSeqInd).Size)
            Else
                Return Nothing
            End If
        End Function

        Public Overridable Function Size() As Integer
            Return Len(FoldString)
        End Function
        ''' <summary>
        ''' Span from the first '(' to the last ')', so unpaired flanks outside the outermost pair
        ''' are excluded.
        ''' </summary>
        Public Function IntSize() As Integer
            Return IntEnd() - IntStart() + 1
        End Function
        Public Function IntStart() As Integer
            Return InStr(FoldString, "(")
        End Function
        Public Function IntEnd() As Integer
            Return InStrRev(FoldString, ")")
        End Function
        ''' <summary>
        ''' Length minus the apex loop and the unpaired flanks, which equals IntSize minus ApexSize:
        ''' for '..((((...))))..' 15 - 3 - 2 - 2 = 8.
        ''' </summary>
        Public Function StemSize() As Integer
            Return CInt(Len(FoldString) - ApexSize() - (IntStart() - 1) - (Len(FoldString) - IntEnd()))
        End Function
        Public Function LeftArmSize() As Integer
            Return ApexOpenPos() - IntStart() + 1
        End Function
        Public Function RightArmSize() As Integer
            Return IntEnd() - ApexClosePos() + 1
        End Function

        ''' <summary>
        ''' Same apex rules as StatHP_ApexOpen and StatHP_ApexClose, applied to the stored fold
        ''' string.
        ''' </summary>
        Public Function ApexOpenPos() As Integer
            Return InStrRev(FoldString, "(", InStr(FoldString, ")"))
        End Function
        Public Function ApexClosePos() As Integer
            Return InStr(InStrRev(FoldString, "("), FoldString, ")")
        End Function
        ''' <summary>
        ''' Midpoint of the apex pair: (10 - 6) / 2 + 6 = 8; an even loop gives a half position.
        ''' </summary>
        Public Function ApexPos() As Single
            Return (ApexClosePos() - ApexOpenPos()) / 2 + ApexOpenPos()
        End Function
        ''' <summary>
        ''' Unpaired positions strictly inside the apex pair: 10 - 6 - 1 = 3.
        ''' </summary>
        Public Function ApexSize() As Single
            Return ApexClosePos() - ApexOpenPos() - 1
        End Function
        ''' <summary>
        ''' Limits a fold string to the stem region that fits MaxLen, growing outward from a seed
        ''' pair, and returns it masked to full length (Trim False) or cut out (Trim True). Sizemode
        ''' picks the measure: 0 whole span, 1 span minus the apex loop, 2 the longer arm, 3 the
        ''' shorter arm, arms counted from the outer pair to the apex pair inclusive. A seed that
        ''' already fails yields an all-dot string, or an empty one when trimming.
        ''' </summary>
        Public Function SizeFoldStr(ByVal MaxLen As Integer, Optional ByVal StartPos As Integer = 0, Optional ByVal EndPos As Integer = 0, Optional ByVal Sizemode As Single = 0, Optional ByVal Trim As Boolean = False) As String
            Dim TestHP As New Hairpin
            TestHP.FoldString = FoldString
            Dim Apex1 As Integer
            Dim Apex2 As Integer
            Dim ApexSize As Integer
            Dim Start1 As Integer
            Dim End1 As Integer
            Apex1 = TestHP.ApexOpenPos()
            Apex2 = TestHP.ApexClosePos()
            ApexSize = TestHP.ApexSize()
            ' Integer parameters compared with Nothing are compared with 0. With both positions
            ' given the seed runs from the first '(' at or after StartPos to the last ')' at or
            ' before EndPos, and MaxLen 0 skips straight to masking.
            If StartPos <> Nothing AndAlso EndPos <> Nothing Then
                Start1 = InStr(StartPos, TestHP.FoldString, "(")
                End1 = InStrRev(TestHP.FoldString, ")", EndPos)
                If MaxLen = Nothing Then GoTo Size0
            ElseIf StartPos = Nothing AndAlso EndPos = Nothing Then
                ' No positions: MaxLen 0 returns the string unchanged; otherwise the seed is the
                ' apex pair.
                If MaxLen = Nothing Then Return TestHP.FoldString
                Start1 = Apex1
                End1 = Apex2
            ElseIf StartPos <> Nothing Then
                ' A single position gives one end of the seed and FindPartner supplies the other.
                Start1 = InStr(StartPos, TestHP.FoldString, "(")
                End1 = FindPartner(Start1, TestHP.FoldString)
                If MaxLen = Nothing Then GoTo Size0
            ElseIf EndPos <> Nothing Then
                End1 = InStrRev(TestHP.FoldString, ")", EndPos)
                Start1 = FindPartner(End1, TestHP.FoldString)
                If MaxLen = Nothing Then GoTo Size0
            End If

            ' Mode 0 rejects a seed wider than MaxLen and mode 1 one whose span without the apex
            ' loop exceeds it.
            If Sizemode = 0 Then
                If End1 - Start1 + 1 > MaxLen Then GoTo GetOut
            ElseIf Sizemode = 1 Then
                If End1 - Start1 + 1 - ApexSize > MaxLen Then GoTo GetOut
            ElseIf (Sizemode = 2 OrElse Sizemode = 3) Then
                ' In mode 2 the seed is rejected when either arm exceeds MaxLen; in mode 3 only
                ' when both arms exceed it.
                If (Sizemode = 2 AndAlso (Apex1 - Start1 + 1 > MaxLen OrElse End1 - Apex2 + 1 > MaxLen)) _
                    OrElse (Apex1 - Start1 + 1 > MaxLen AndAlso End1 - Apex2 + 1 > MaxLen) Then
                    GoTo GetOut
                End If
            End If

            Dim PairBaseSize As Integer
            Dim PairBaseEnd As Integer
            Dim PairBaseLen As Integer
            Dim PairBaseSizeT As Integer
            Dim ApexFromLeftD1 As Integer
            Dim ApexFromRightD1 As Integer
            Dim DistLarge As Integer
            Dim DistSmall As Integer
            Do
                ' Candidate pair: the nearest '(' left of the current start and its FindPartner
                ' position; InStrRev returning 0 means no '(' is left, so growth stops.
                PairBaseSize = InStrRev(TestHP.FoldString, "(", Start1 - 1)
                If PairBaseSize = 0 Then Exit Do
                PairBaseEnd = FindPartner(PairBaseSize, TestHP.FoldString)
                PairBaseLen = PairBaseEnd - PairBaseSize + 1
                PairBaseSizeT = PairBaseLen - ApexSize
                ApexFromLeftD1 = Apex1 - PairBaseSize + 1
                ApexFromRightD1 = PairBaseEnd - Apex2 + 1
                ' DistLarge and DistSmall are the two arm lengths of the candidate, measured to
                ' the apex pair inclusive, for modes 2 and 3.
                If ApexFromLeftD1 >= ApexFromRightD1 Then
                    DistLarge = ApexFromLeftD1
                    DistSmall = ApexFromRightD1
                Else
                    DistLarge = ApexFromRightD1
                    DistSmall = ApexFromLeftD1
                End If
                ' The first candidate over the limit ends growth and the last accepted pair stays.
                If Sizemode = 0 Then
                    If PairBaseLen > MaxLen Then Exit Do
                ElseIf Sizemode = 1 Then
                    If PairBaseSizeT > MaxLen Then Exit Do
                ElseIf Sizemode = 2 Then
                    If DistLarge > MaxLen Then Exit Do
                ElseIf Sizemode = 3 Then
                    If DistSmall > MaxLen Then Exit Do
                End If
                Start1 = PairBaseSize
                End1 = PairBaseEnd
                ' Position 1 is the left edge of the string, so no further pair can enclose this
                ' one.
                If Start1 = 1 Then Exit Do
            Loop
Size0:
            ' Example, mode 0 with MaxLen 8 on '..((((...))))..': the seed 6..10 fits, the pair
            ' 5/11 (span 7) is accepted and 4/12 (span 9) is not, so masking yields
            ' '....((...))....'.
            If Trim Then
                TestHP.FoldString = Mid(TestHP.FoldString, Start1, End1 - Start1 + 1)
            Else
                If Start1 > 1 Then
                    Mid(TestHP.FoldString, 1, Start1 - 1) = Replace(Mid(TestHP.FoldString, 1, Start1 - 1), "(", ".")
                    Mid(TestHP.FoldString, 1, Start1 - 1) = Replace(Mid(TestHP.FoldString, 1, Start1 - 1), ")", ".")
                End If
                If End1 < Len(TestHP.FoldString) Then
                    Mid(TestHP.FoldString, End1 + 1, Len(TestHP.FoldString) - End1) = Replace(Mid(TestHP.FoldString, End1 + 1, Len(TestHP.FoldString) - End1), "(", ".")
                    Mid(TestHP.FoldString, End1 + 1, Len(TestHP.FoldString) - End1) = Replace(Mid(TestHP.FoldString, End1 + 1, Len(TestHP.FoldString) - End1), ")", ".")
                End If
            End If
            Return TestHP.FoldString
GetOut:
            ' Trimming returns an empty string; otherwise every position becomes '.', keeping the
            ' length so positions still match the sequence.
            If Trim Then Return ""
            For I1 As Integer = 1 To Len(TestHP.FoldString)
                Mid(TestHP.FoldString, I1, 1) = "."
            Next
            Return TestHP.FoldString
        End Function

        ''' <summary>
        ''' Grows outward from the apex pair, taking each enclosing pair whose whole span fits
        ''' MaxLen, and returns a three-element array {kept substring, its start, its length}.
        ''' </summary>
        Public Function TrimFoldStr(ByVal MaxLen As Integer)
            Dim ApexClosePos, ApexOpenPos As Integer
            Dim ApexTrimPos, ApexTrimPosClose As Integer
            Dim ApexOpenPosTrimPartner, ApexCloseFlankingLoop, ApexClosefSizeLoop As Integer
            Dim TrimResult(2) As Object
            Dim FoldStr As Object
            Dim TrimSize As Integer
            FoldStr = FoldString

            ' MaxLen 0, or a string no longer than MaxLen, returns the whole string starting at
            ' position 1.
            If MaxLen = 0 OrElse Len(FoldString) <= MaxLen Then
                'above tests if maxlen = 0 = Nothing: return original.. OR if maxlen < foldstr size: no trimming
                TrimResult(0) = FoldStr : TrimResult(1) = 1 : TrimResult(2) = Len(TrimResult(0))
                Return TrimResult
            End If

            ApexOpenPos = InStrRev(FoldStr, "(", InStr(1, FoldStr, ")"))
            ApexClosePos = InStr(InStrRev(FoldStr, "("), FoldStr, ")")
            If ApexClosePos - ApexOpenPos + 1 > MaxLen Then
                TrimResult(0) = Nothing : TrimResult(1) = 0 : TrimResult(2) = 0
            End If
            TrimSize = ApexClosePos - ApexOpenPos + 1
            ApexTrimPos = ApexOpenPos
            ApexTrimPosClose = ApexClosePos
            Do
                ' Growth stops at the first enclosing pair wider than MaxLen, when no '(' is left,
                ' or at position 1. With '..((((...))))..' and MaxLen 9 the pairs 5/11 and 4/12
                ' fit and 3/13 does not, so the result is start 4, length 9.
                ApexOpenPosTrimPartner = InStrRev(FoldStr, "(", ApexTrimPos - 1)
                If ApexOpenPosTrimPartner <> 0 Then
                    ApexCloseFlankingLoop = FindPartner(ApexOpenPosTrimPartner, FoldStr)
                    ApexClosefSizeLoop = ApexCloseFlankingLoop - ApexOpenPosTrimPartner + 1
                    If ApexClosefSizeLoop <= MaxLen Then
                        ApexTrimPos = ApexOpenPosTrimPartner
                        ApexTrimPosClose = ApexCloseFlankingLoop
                        If ApexTrimPos <> 1 Then Continue Do
                    End If
                End If
                Exit Do
            Loop
            TrimResult(0) = Mid(FoldStr, ApexTrimPos, ApexTrimPosClose - ApexTrimPos + 1)
            TrimResult(1) = ApexTrimPos : TrimResult(2) = Len(TrimResult(0))
            Return TrimResult
        End Function
        ''' <summary>
        ''' True when no '(' follows the apex '(' (the last '(' before the first ')'), so the string
        ''' has a single loop. '((..))((..))' has its apex '(' at 2 and another '(' at 7, so it
        ''' returns False.
        ''' </summary>
        Public Function FoldStrIsAbs() As Boolean
            Dim ApexClose As Integer
            ApexClose = InStrRev(FoldString, "(", InStr(FoldString, ")"))
            If InStr(ApexClose + 1, FoldString, "(") > 0 Then Return False 'HAS INNER LOOP 
            Return True
        End Function
        'Obtains a fold string where sequences located outside the asc/des hairpin regions are masked with . 
        Overridable Function GetAbsFoldStr(Optional ByVal MaxLen As Integer = 0, Optional ByVal StartPos As Integer = 0, Optional ByVal EndPos As Integer = 0, Optional ByVal TrimFoldStr As Boolean = False, Optional ByVal SetMyFoldStr As Boolean = False)
            'The setmyfoldstr creates a new foldstring in the original one...
            Dim NewHP As Hairpin = Me.MemberwiseClone
            ' Works on NewHP, a shallow copy: masking replaces NewHP's fold string and leaves this
            ' hairpin's untouched, while the MIR objects are shared. Returns Nothing when no
            ' hairpin of a multi-branch structure overlaps every MIR.
            Dim MirFoundInLocation As Boolean
            ' Brackets before StartPos and after EndPos become dots; the length stays, so
            ' positions still match the sequence.
            If StartPos <> 0 Then
                'Mask from StartPos - EndPos
                Mid(NewHP.FoldString, 1, StartPos - 1) = Replace(Mid(NewHP.FoldString, 1, StartPos - 1), "(", ".")
                Mid(NewHP.FoldString, 1, StartPos - 1) = Replace(Mid(NewHP.FoldString, 1, StartPos - 1), ")", ".")
            End If
            If EndPos <> 0 Then
                'Mask from StartPos to EndPos
                Mid(NewHP.FoldString, EndPos + 1, Len(NewHP.FoldString) - EndPos) = Replace(Mid(NewHP.FoldString, EndPos + 1, Len(NewHP.FoldString) - EndPos), "(", ".")
                Mid(NewHP.FoldString, EndPos + 1, Len(NewHP.FoldString) - EndPos) = Replace(Mid(NewHP.FoldString, EndPos + 1, Len(NewHP.FoldString) - EndPos), ")", ".")
            End If
            ' Same multi-branch test as FoldStrIsAbs, applied to the already masked copy.
            If InStr(InStrRev(NewHP.FoldString, "(", InStr(NewHP.FoldString, ")")) + 1, NewHP.FoldString, "(") > 0 Then
                ' AnalyzeStructure is given the original, unmasked fold string; the code below
                ' reads StartPos, EndPos, ApexOpenPos, ApexClosePos, Size and ParentHPs of its
                ' Hairpins.
                Dim TmpHP As New AnalyzeStructure
                TmpHP.FoldString = Me.FoldString
                TmpHP.AnalyzeMe()
                If IsNothing(TmpHP.Hairpins) = False Then
                    'Mask all adjacent to the only region as there is only one hairpin region and select the main values from the other hairpin containing it.
                    'Remask all intervals and start by the closest to the region that has the 
                    'hairpin region contains any constitutting MIr. Find that by masking all regions that contain the MIR and verifying whether the hairpin region...
                    'For this process the mir start pos must be available... if the mir data is not available, we will mask everything...
                    Dim ApexOpenN
                    Dim ApexCloseN
                    Dim MinPos As Integer
                    Dim MaxPos As Integer
                    Dim StartTestN
                    Dim EndTestN
                    Dim TmpHPOri = Nothing
                    Dim TmpHOSize() As Integer
                    Dim TmpHPInd() As Integer
                    Dim TmpParHPs() As Integer
                    ' With a single hairpin found, nothing is masked in this block.
                    If UBound(TmpHP.Hairpins) > 0 Then
                        'Iterate changing arrays to set the smallest hairpign size
                        ReDim TmpHOSize(UBound(TmpHP.Hairpins))
                        ReDim TmpHPInd(UBound(TmpHP.Hairpins))
                        For nHP As Integer = 0 To UBound(TmpHP.Hairpins)
                            TmpHOSize(nHP) = TmpHP.Hairpins(nHP).Size
                            TmpHPInd(nHP) = nHP
                        Next nHP
                        ' Array.Sort with two arrays orders TmpHPInd by the sizes in TmpHOSize, so
                        ' index 0 becomes the smallest hairpin.
                        Array.Sort(TmpHOSize, TmpHPInd)
                        'Now start with the smallest hairpin for determination
                        If IsNothing(MIRs) = True Then
                            'If no mir is available then chose the largest hairpin as the one to use... we do not have a mir to shortlist
                            Array.Reverse(TmpHPInd)
                            ' After reversal the first index is the largest hairpin, which is
                            ' chosen when there are no MIRs to narrow the choice.
                            TmpHPOri = TmpHPInd(0)
                        Else
                            'Verify whether the regions can fit the mirs... if they cannot, we cannot mask any regions... 
                            'If the mir and affected hairpin structure matches then mask everything except that mir... 
                            'Need a list of MIRS
                            For Each cMir As MIR In MIRs
                                ' MinPos and MaxPos gather the span covered by all MIRs, through
                                ' CompVals in mode 3 and mode 1 with a 0 seed.
                                CompVals(cMir.StartPos, MinPos, 3, 0)
                                CompVals(cMir.EndPos, MaxPos, 1, 0)
                            Next cMir
                            MirFoundInLocation = True
                            ' From the smallest hairpin upward, the first whose span overlaps
                            ' every MIR, that is CalcOverlap is non-zero for each, is chosen.
                            For nHP As Integer = 0 To UBound(TmpHPInd)
                                MirFoundInLocation = True
                                For Each cMir As MIR In MIRs
                                    If CalcOverlap(TmpHP.Hairpins(TmpHPInd(nHP)).StartPos, TmpHP.Hairpins(TmpHPInd(nHP)).EndPos, cMir.StartPos, cMir.EndPos) = 0 Then
                                        MirFoundInLocation = False
                                        Exit For
                                    End If
                                Next cMir
                                If MirFoundInLocation = True Then
                                    TmpHPOri = TmpHPInd(nHP)
                                    Exit For
                                End If
                            Next nHP
                            ' No hairpin holds all MIRs.
                            If IsNothing(TmpHPOri) = True Then Return Nothing
                            'The mir region is contained by the hairpin selected from the list... however
                            'there may be another hairpin containing that hairpin selected from the list... we have to disregard that situation
                            'Therefore we will see if a larger, chronologically acceptable hairpin structure also contains the region...
                            'For that if conditions such as start positions being equal of larger and being higher/lower according to the list form the
                            'SMALLER selected hairpin end position if the larger hairpin end position is higher or lower than the end position...
                            'that is this is a chronologically acceptable match and this structure contains both the MIR start and End.
                            'If the MIRstart/End does not conform to these cases, then the hairpin containing the mir is a parent hairpin and should be
                            'disregarded and the smaller hiarpins used instead. 
NewMirTest:
                            ' If the chosen hairpin does not contain the whole MIR span, its
                            ' parents are tried from largest to smallest: the first parent whose
                            ' apex '(' is at or after MinPos, or at or before MaxPos, becomes the
                            ' choice and is tested again. ParentHPs holds one-based numbers, hence
                            ' the - 1.
                            If MinPos >= TmpHP.Hairpins(TmpHPOri).StartPos AndAlso MaxPos <= TmpHP.Hairpins(TmpHPOri).EndPos Then
                                'Do nothing... or first mask everyything out as a reference index...
                            Else
                                If Not (IsNothing(TmpHP.Hairpins(TmpHPOri).ParentHPs)) Then
                                    'Get the parent hairpins
                                    TmpParHPs = TmpHP.Hairpins(TmpHPOri).ParentHPs.Clone
                                    'Sort it ascending to conform to the structure arrays
                                    'Keep in mind that this does not minimize the inner load level
                                    'being analyzed to the smallest possible inner level hairpin... it might be necessary to create an outer extraction loop
                                    ReDim TmpHOSize(UBound(TmpParHPs))
                                    For nHP As Integer = 0 To UBound(TmpParHPs)
                                        TmpHOSize(nHP) = TmpHP.Hairpins(TmpParHPs(nHP) - 1).Size
                                    Next
                                    Array.Sort(TmpHOSize, TmpParHPs)
                                    'Fix the order to correspond to the one used in the MIR tests
                                    Array.Reverse(TmpParHPs)
                                    For ParRegionTMP As Integer = 0 To UBound(TmpParHPs)
                                        If MinPos <= TmpHP.Hairpins(TmpParHPs(ParRegionTMP) - 1).ApexOpenPos Then
                                            TmpHPOri = TmpParHPs(ParRegionTMP) - 1
                                            GoTo NewMirTest
                                        ElseIf MaxPos >= TmpHP.Hairpins(TmpParHPs(ParRegionTMP) - 1).ApexOpenPos Then
                                            TmpHPOri = TmpParHPs(ParRegionTMP) - 1
                                            GoTo NewMirTest
                                        End If
                                    Next ParRegionTMP
                                End If
                            End If
                        End If
                        'Once these are ok, then we can just draw the new, masked array value...
                        If IsNothing(TmpHPOri) = False Then
                            'Add criteria to ensure that the Mir does not found the hairpin inside a larger
                            'hairpin that has a better chance. Therefore no inner imported loop is checked for size
                            'and a hairpin is picked, then verified to contain the mir, then verified if it is acceptable
                            StartTestN = TmpHP.Hairpins(TmpHPOri).StartPos
                            EndTestN = TmpHP.Hairpins(TmpHPOri).EndPos
                            ApexOpenN = TmpHP.Hairpins(TmpHPOri).ApexOpenPos
                            ApexCloseN = TmpHP.Hairpins(TmpHPOri).ApexClosePos
                            'Select only one hairpin as the base... mask everything outside it and inside its apex
                            If StartTestN > 1 Then
                                Mid(NewHP.FoldString, 1, StartTestN - 1) = Replace(Mid(NewHP.FoldString, 1, StartTestN - 1), "(", ".")
                                Mid(NewHP.FoldString, 1, StartTestN - 1) = Replace(Mid(NewHP.FoldString, 1, StartTestN - 1), ")", ".")
                            End If
                            If EndTestN < Len(NewHP.FoldString) Then
                                Mid(NewHP.FoldString, EndTestN + 1, Len(NewHP.FoldString) - EndTestN) = Replace(Mid(NewHP.FoldString, EndTestN + 1, Len(NewHP.FoldString) - EndTestN), "(", ".")
                                Mid(NewHP.FoldString, EndTestN + 1, Len(NewHP.FoldString) - EndTestN) = Replace(Mid(NewHP.FoldString, EndTestN + 1, Len(NewHP.FoldString) - EndTestN), ")", ".")
                            End If
                            Mid(NewHP.FoldString, ApexOpenN + 1, ApexCloseN - ApexOpenN - 1) = Replace(Mid(NewHP.FoldString, ApexOpenN + 1, ApexCloseN - ApexOpenN - 1), "(", ".")
                            Mid(NewHP.FoldString, ApexOpenN + 1, ApexCloseN - ApexOpenN - 1) = Replace(Mid(NewHP.FoldString, ApexOpenN + 1, ApexCloseN - ApexOpenN - 1), ")", ".")
                        Else
                            Return Nothing
                        End If
                    End If
                End If
            End If
            'Cleanup the outer, probable non-conformities
            Dim SPos As Integer = 1
            Dim EPos As Integer = Len(NewHP.FoldString)
            Dim CPos As Integer = SPos + EPos - 1
            ' MaxLen above 0 narrows the result to the region TrimFoldStr grows from the apex;
            ' TrimFoldStr returns {string, start, length}, so CPos = SPos + length - 1 is the last
            ' kept position: start 11 and length 40 keep 11..50.
            If IsNothing(MaxLen) = False Then
                If MaxLen <> 0 Then
                    Dim tmpoArr = NewHP.TrimFoldStr(MaxLen)
                    If IsNothing(tmpoArr(0)) Then Return Nothing
                    SPos = tmpoArr(1)
                    EPos = tmpoArr(2)
                    CPos = SPos + EPos - 1
                    ' TrimFoldStr True replaces the fold string with the kept substring; otherwise
                    ' brackets outside SPos..CPos become dots and the length stays.
                    If TrimFoldStr = True Then
                        'Determine if the trim mode is specified            
                        NewHP.FoldString = tmpoArr(0)
                    Else
                        'The original fold string is conserved, but masked according to the modified return for tirmfoldstr
                        If SPos > 1 Then
                            'Mask the outer extended sequence regions...
                            Mid(NewHP.FoldString, 1, SPos - 1) = Replace(Mid(NewHP.FoldString, 1, SPos - 1), "(", ".")
                            Mid(NewHP.FoldString, 1, SPos - 1) = Replace(Mid(NewHP.FoldString, 1, SPos - 1), ")", ".")
                        End If
                        If CPos < Len(NewHP.FoldString) Then

                            'Mask outside sequence reagions
                            Mid(NewHP.FoldString, CPos + 1, Len(NewHP.FoldString) - CPos) = Replace(Mid(NewHP.FoldString, CPos + 1, Len(NewHP.FoldString) - CPos), "(", ".")
                            Mid(NewHP.FoldString, CPos + 1, Len(NewHP.FoldString) - CPos) = Replace(Mid(NewHP.FoldString, CPos + 1, Len(NewHP.FoldString) - CPos), ")", ".")
                        End If
                    End If
                End If
            End If
            Dim ISPos As Integer = 1
            Dim IEPos As Integer = Len(NewHP.FoldString)
            Dim ICPos As Integer = ISPos + IEPos - 1
            ' Trimming cuts to the first '(' through the last ')', dropping masked flanks from the
            ' fold string and the sequence; ISPos records where the cut starts for the MIR shift
            ' below.
            If TrimFoldStr = True Then
                ISPos = NewHP.IntStart
                ICPos = NewHP.IntEnd
                IEPos = ICPos - ISPos + 1
                If ISPos > 1 OrElse ICPos < Len(NewHP.FoldString) Then
                    NewHP.FoldString = Mid(NewHP.FoldString, ISPos, IEPos)
                    NewHP.Sequence = Mid(NewHP.Sequence, ISPos, IEPos)
                End If
            End If
            ' Writes the result back into this hairpin and moves every MIR left by ISPos - 1,
            ' clamped to 1 and the new length: with ISPos 11 a MIR at 15..36 becomes 5..26.
            ' Without trimming ISPos stays 1 and MIR positions do not move.
            If SetMyFoldStr = True Then
                'Cleans the mirs to match the new trimmed foldstring and foldstr
                'Remask the array
                Me.FoldString = NewHP.FoldString.Clone
                Me.Sequence = NewHP.Sequence.Clone
                If IsNothing(Me.MIRs) = False Then
                    For Each cMir As MIR In Me.MIRs
                        cMir.StartPos -= (ISPos - 1)
                        If cMir.StartPos < 1 Then cMir.StartPos = 1
                        cMir.EndPos -= (ISPos - 1)
                        If cMir.EndPos > Len(Me.FoldString) Then cMir.EndPos = Len(Me.FoldString)
                    Next cMir
                End If
            End If
            Return NewHP.FoldString
        End Function
        ''' <summary>
        ''' Bulges fills itself on read, so a hairpin without bulges gives 0 after the search.
        ''' </summary>
        Public Function BulgeCount() As Integer
            If IsNothing(Bulges) Then
                FindBulges(0, True)
            End If
            If IsNothing(Bulges) Then Return 0
            Return UBound(Bulges) + 1
        End Function
        ''' <summary>
        ''' Scans the masked fold string left to right for runs of '.' inside the stem and records
        ''' each as a Bulge, pairing a run on one arm with the opposite side through FindPartner;
        ''' runs inside the apex loop are skipped. MaxLen goes to GetAbsFoldStr for the masking, and
        ''' Set_Bulges True stores the result in Bulges, which is how the Bulges getter fills
        ''' itself.
        ''' </summary>
        Public Function FindBulges(Optional ByVal MaxLen As Integer = 0, Optional ByVal Set_Bulges As Boolean = False)
            Dim BulgeArr() As Bulge
            Dim NewBulge As Bulge
            Dim Apex_Open As Object
            Dim Apex_Close As Object
            Dim ApexSize As Object
            Dim LeftBulge_Open As Integer
            Dim LeftBulge_Close As Integer
            Dim RightBulge_Close As Integer
            Dim RightBulge_Open As Integer
            Dim LeftGap_Start As Integer
            Dim LeftGap_End As Integer
            Dim RightGap_Start As Integer
            Dim RightGap_End As Integer
            Dim BulgeLoop As Integer
            Dim FoldStr As Object
            Dim BulgeFoldStrPos As Integer
            Dim IntBulgeArr As String
            Dim RestoreOffset As Object

            Dim TestHP As Hairpin
            ' Masking runs on a clone with SetMyFoldStr True, so only the clone's fold string
            ' changes; with trimming off, the MIR shift is zero even though the clone shares MIR
            ' objects with this hairpin.
            TestHP = MemberwiseClone()
            If Not FoldStrIsAbs() Then
                TestHP.GetAbsFoldStr(MaxLen, 0, 0, False, True)
            End If

            Apex_Open = TestHP.ApexOpenPos()
            Apex_Close = TestHP.ApexClosePos()
            ApexSize = TestHP.ApexSize()
            FoldStr = TestHP.FoldString
            ' Scanning starts at the first '(', so unpaired bases before the stem are never taken
            ' as bulges.
            BulgeFoldStrPos = InStr(1, FoldStr, "(")
            Do
                BulgeLoop = InStr(BulgeFoldStrPos, FoldStr, ".")
                ' A dot inside the apex loop moves the scan to the apex ')' and looks again, so
                ' the loop itself is not a bulge.
                If (BulgeLoop > Apex_Open And BulgeLoop < Apex_Close) Then
                    BulgeFoldStrPos = Apex_Close 'We do not set for any left right blubs for the apex
                    BulgeLoop = InStr(BulgeFoldStrPos, FoldStr, ".")
                End If
                If BulgeLoop = 0 Then
                    Exit Do
                ElseIf BulgeLoop < Apex_Open Then  'BulgedLoopL...
                    LeftGap_Start = BulgeLoop
                    LeftGap_End = InStr(LeftGap_Start, FoldStr, "(") - 1
                    LeftBulge_Open = LeftGap_Start - 1
                    LeftBulge_Close = LeftGap_End + 1
                    RightBulge_Close = FindPartner(LeftBulge_Open, FoldStr)
                    RightBulge_Open = FindPartner(LeftBulge_Close, FoldStr)
                    If IntBulgeArr <> "" Then
                        IntBulgeArr &= vbCr
                    End If
                    IntBulgeArr &= LeftBulge_Open & "-" & LeftBulge_Close & ":" & RightBulge_Open & "-" & RightBulge_Close
                    ' Scanning resumes at the '(' closing the run, so the next search starts after
                    ' this bulge.
                    BulgeFoldStrPos = LeftBulge_Close
                Else 'BulgedLoopR
                    RightGap_Start = BulgeLoop
                    RightGap_End = InStr(RightGap_Start, FoldStr, ")") - 1
                    ' Dots after the last ')' have no closing bracket, so the scan ends there.
                    If RightGap_End <= 0 Then Exit Do
                    RightBulge_Open = RightGap_Start - 1
                    RightBulge_Close = RightGap_End + 1

                    ' A right-arm run already recorded as the right side of a left-arm bulge (an
                    ' interior loop with unpaired bases on both sides) is skipped, so each loop
                    ' appears once. RestoreOffset holds Nothing here and adds 0.
                    If Not IsNothing(BulgeArr) Then
                        For Each ExBulge As Bulge In BulgeArr
                            If ExBulge.ROpen = RightBulge_Open + RestoreOffset AndAlso ExBulge.RClose = RightBulge_Close + RestoreOffset Then
                                'If yes, then it is some aditional bulge for the same loop, we already add..
                                BulgeFoldStrPos = RightBulge_Close
                                GoTo SkipBulge
                            End If
                        Next
                    End If
                    ' The right run's inner and outer pairs give the left positions through
                    ' FindPartner, keeping LOpen below LClose.
                    LeftBulge_Close = FindPartner(RightBulge_Open, FoldStr)
                    LeftBulge_Open = FindPartner(RightBulge_Close, FoldStr)
                    BulgeFoldStrPos = RightBulge_Close
                End If
                ' The array grows by one slot per bulge; it stays Nothing when no bulge is found.
                NewBulge = New Bulge
                NewBulge.LOpen = LeftBulge_Open
                NewBulge.LClose = LeftBulge_Close
                NewBulge.ROpen = RightBulge_Open
                NewBulge.RClose = RightBulge_Close
                If IsNothing(BulgeArr) Then
                    ReDim BulgeArr(0)
                Else
                    ReDim Preserve BulgeArr(UBound(BulgeArr) + 1)
                End If
                BulgeArr(UBound(BulgeArr)) = NewBulge
SkipBulge:
            Loop
            If Set_Bulges Then
                Bulges = BulgeArr
            End If
            Return BulgeArr
        End Function

    End Class
    Public Class HP_FoldString
        Private FoldStr_Val As String

        Public Property FoldStr() As String
            Get
                Return FoldStr_Val
            End Get
            Set(ByVal value As String)
                FoldStr_Val = value
            End Set
        End Property

    End Class
End Class
