Option Explicit On
''' <summary>
''' A loaded file of hairpins. Statistics and the shared StatisticSettings are built on first read,
''' and HairpinCount returns 0 while Hairpins is Nothing.
''' </summary>
Public Class HairpinFile
    Private Name_Val As String
    Private FileName_Val As String
    Private Path_Val As String
    Private Hairpins_Val() As Hairpin
    Private Statistics_Val As Hairpins_Statistics
    Private StatSettings_Val As StatisticSettings
    Public Property StatSettings() As StatisticSettings
        Get
            'Get the hairpin file settings
            If IsNothing(StatSettings_Val) = True Then
                ' Created on demand and bound to this file, since its setters clear this file's
                ' statistics through ParentFile.
                StatSettings_Val = New StatisticSettings
                StatSettings_Val.ParentFile = Me
            End If
            'Return the hairpin file settings
            Return StatSettings_Val
        End Get
        Set(ByVal value As StatisticSettings)
            'Set the hairpin file settings
            StatSettings_Val = value
        End Set
    End Property
    'The name
    Public Property Name() As String
        Get
            Return Name_Val
        End Get
        Set(ByVal value As String)
            Name_Val = value
        End Set

    End Property
    'The file name
    Public Property FileName() As String
        Get
            Return FileName_Val
        End Get
        Set(ByVal value As String)
            FileName_Val = value
        End Set
    End Property
    'The path
    Public Property Path() As String
        Get
            Return Path_Val
        End Get
        Set(ByVal value As String)
            Path_Val = value
        End Set
    End Property
    'The hairpins array
    Public Property Hairpins() As Hairpin()
        Get
            Return Hairpins_Val
        End Get
        Set(ByVal value As Hairpin())
            Hairpins_Val = value
        End Set
    End Property
    'The hairpin statistics
    Public Property Statistics() As Hairpins_Statistics
        Get
            ' Built on first read once Hairpins exist, and cached until a settings change clears
            ' it. It holds the Hairpins array reference passed here.
            If IsNothing(Statistics_Val) = True AndAlso IsNothing(Hairpins) = False Then
                'if there are no statistics and hairpins the set the statistics and set the default settings
                Statistics_Val = New Hairpins_Statistics
                Statistics_Val.StatSettings = Me.StatSettings
                Statistics_Val.Hairpins = Me.Hairpins
                Statistics_Val.SetStats()
            End If
            Return Statistics_Val
        End Get
        Set(ByVal value As Hairpins_Statistics)
            Statistics_Val = value
        End Set
    End Property
    'Adds a hairpin to the hairpins array
    Overridable Function AddHairpin(Optional ByVal SetHP As Hairpin = Nothing)
        'Resize array and add a hairpin to the hairpin array. Updates the hairpin stat settings value
        If IsNothing(Hairpins) = True Then ReDim Hairpins(0) Else ReDim Preserve Hairpins(UBound(Hairpins) + 1)
        Dim NHP As New Hairpin
        ' A passed hairpin is stored itself rather than a copy, and its StatSettings is replaced
        ' by the file's shared settings.
        If IsNothing(SetHP) = False Then NHP = SetHP
        NHP.StatSettings = Me.StatSettings
        Hairpins(UBound(Hairpins)) = NHP
        Return (Hairpins(UBound(Hairpins)))
    End Function
    Function HairpinCount() As Integer
        If IsNothing(Hairpins) = True Then Return 0
        Return (UBound(Hairpins) + 1)
    End Function
    ''' <summary>
    ''' MemberwiseClone is shallow. The copy shares the Hairpins array, the settings and any cached
    ''' statistics with this file.
    ''' </summary>
    Function Clone()
        Return Me.MemberwiseClone
    End Function
    ''' <summary>
    ''' Shared by the file and by every hairpin added through AddHairpin. Changing a sizing setting
    ''' clears both file and hairpin statistics. ParentFile must be set before any setter changes a
    ''' value, because the clearing helpers dereference it.
    ''' </summary>
    Public Class StatisticSettings
        'Tracks statistic related settings
        Private ParentFile_Val As HairpinFile
        Private StatSett_Changed_Val As Boolean
        Private StatSettHP_Changed_Val As Boolean
        Private StatSett_AbsNumbers_Val As Boolean 'True = Use absolute numbers, false = use relative numbers.
        Private StatSett_MaxStemSize_Val As Integer
        Private StatSett_MaxHPSize_Val As Integer
        Private StatSett_NormLen_Val As Integer
        Private StatSett_SizeLim_Val As Integer
        Private StatSett_SizeLimMode_Val As Integer 'The setting that defines the mode to be used when selecting the TrimFoldStr Parameters for creating hairpin statistics. Mode 0 = Pre-Apex Length, Mode1 = Pre-Apex Stem length, Mode 2 = Longest Arm Length, Mode 3 = Shortest Arm Length
        'Tracks the parent hairpin file
        Public Property ParentFile() As HairpinFile
            Get
                Return ParentFile_Val
            End Get
            Set(ByVal value As HairpinFile)
                ParentFile_Val = value
            End Set
        End Property
        'Stores the settings to be used when creating the Trimmed Fold string
        Public Property StatSett_SizeLim() As Integer
            Get
                Return StatSett_SizeLim_Val
            End Get
            Set(ByVal value As Integer)
                If value <> StatSett_SizeLim_Val Then EraseStats()
                StatSett_SizeLim_Val = value
            End Set
        End Property
        ''' <summary>
        ''' Stored as given. Hairpin_Statistics.SetStats treats 0 as off and subtracts 1 before
        ''' calling SizeFoldStr, so values 1 to 4 pick SizeFoldStr modes 0 to 3.
        ''' </summary>
        Public Property StatSett_SizeLimMode() As Integer
            Get
                Return StatSett_SizeLimMode_Val
            End Get
            Set(ByVal value As Integer)
                If value <> StatSett_SizeLimMode_Val Then EraseStats()
                StatSett_SizeLimMode_Val = value
            End Set
        End Property
        'Stores groups statistical settings
        Public Property StatSett_AbsNumbers() As Boolean
            Get
                Return StatSett_AbsNumbers_Val
            End Get
            Set(ByVal value As Boolean)
                ' AbsNumbers only affects the file-level percentages, so per-hairpin statistics
                ' are kept.
                If value <> StatSett_AbsNumbers_Val Then EraseFileStats()
                StatSett_AbsNumbers_Val = value
            End Set
        End Property
        Public Property StatSett_MaxStemSize() As Integer
            Get
                Return StatSett_MaxStemSize_Val
            End Get
            Set(ByVal value As Integer)
                If value <> StatSett_MaxStemSize_Val Then EraseStats()
                StatSett_MaxStemSize_Val = value
            End Set
        End Property
        Public Property StatSett_MaxHPSize() As Integer
            Get
                Return StatSett_MaxHPSize_Val
            End Get
            Set(ByVal value As Integer)
                If value <> StatSett_MaxHPSize_Val Then EraseStats()
                StatSett_MaxHPSize_Val = value
            End Set
        End Property
        Public Property StatSett_NormLen() As Integer
            Get
                Return StatSett_NormLen_Val
            End Get
            Set(ByVal value As Integer)
                If value <> StatSett_NormLen_Val Then EraseStats()
                StatSett_NormLen_Val = value
            End Set
        End Property
        Private Function EraseStats()
            EraseFileStats()
            EraseHPStats()
        End Function
        Private Function EraseFileStats()
            ParentFile_Val.Statistics = Nothing
        End Function
        Private Function EraseHPStats()
            'Clears the hairpin level statistics if the a hairpin statistical setting changes.
            If IsNothing(ParentFile_Val.Hairpins) = False Then
                For Each cHP As Hairpin In ParentFile_Val.Hairpins
                    cHP.Statistics() = Nothing
                Next cHP
            End If
        End Function
    End Class
    Public Class Hairpins_Statistics
        'The object containing the statistical values of the hairpins in this file
        Public StatSettings As StatisticSettings 'The statistic related settings
        Public Hairpins() As Hairpin
        Public BulgeMaxDiff As Integer 'Holds the size of the largest difference between the two arms
        Public BulgeMaxSize As Integer
        Public StemSize() As Integer
        Public MaxHelix() As Integer
        Public MaxHelixLeft() As Integer
        Public MaxHelixRight() As Integer
        Public MinHelix() As Integer
        Public MinHelixLeft() As Integer
        Public MinHelixRight() As Integer
        Public BulgeStats
        Public PerGCStats() As Single
        Public SizeStats() As Single
        Public PercPaired() As Single
        Public TLoopPos() As Single 'T-loop Position, relative
        Public TLoopSize() As Single 'T-loop size
        Public MirMaxDist() As Single
        Public MirMinDist() As Single
        ''' <summary>
        ''' Builds one table across all hairpins. Each row is a bulge class, each column is how many
        ''' bulges of that class a single hairpin has, and each cell counts hairpins. Hairpins must
        ''' not be Nothing; the file's Statistics getter only calls this when it is set. CountMax is
        ''' the starting column bound and grows as needed.
        ''' </summary>
        Public Function SetStats(Optional ByVal CountMax As Integer = 0)
            'bulgeDiffSize... bulgeSizeList(bulgediff)
            Dim ElCnt As Integer = 0
            Dim GcAbs As Integer = Nothing
            Dim tmparr
            Dim ArrIndex As Integer
            Dim tmpLList As Integer
            Dim tmpGCStems() As Integer
            'Find the largest bulge difference and bulge size of all hairpins
            For n As Integer = 0 To UBound(Hairpins)
                ' Reading Statistics builds a hairpin's statistics on first access, so every
                ' hairpin has been analysed once this loop ends.
                If IsNothing(Hairpins(n).Statistics) = False Then
                    'Enter hairpin data in array
                    '.SizeDiff
                    CompVals(Hairpins(n).Statistics.BulgeMaxDiff, GcAbs, 1, 0) 'DS
                    '.SizeT
                    CompVals(Hairpins(n).Statistics.BulgeMaxSize, tmpLList, 1, 0) 'DS
                End If
            Next n
            BulgeMaxSize = tmpLList
            BulgeMaxDiff = GcAbs

            'Fill ElCnt to determine the maximum number of elements to put in each array index
            For d As Integer = 0 To GcAbs
                ' Uses the same row count as Stats_GetIndCount. Difference d adds Int((largest
                ' size - d) / 2) classes, plus one when d > 0. A largest difference of 2 and a
                ' largest size of 4 give 2 + 2 + 2 = 6 rows.
                ElCnt += Int((tmpLList - d) / 2)
                If d > 0 Then ElCnt += 1
            Next d
            ' Declared without a type, so cells start as Nothing and become numbers on their first
            ' increment.
            Dim tmpaz(ElCnt - 1, CountMax)
            ReDim tmpGCStems(ElCnt - 1)
            ArrIndex = 0
            'Now analyze each hairpin and enter values
            For n As Integer = 0 To UBound(Hairpins)
                tmparr = Hairpins(n).Statistics.BulgeStats
                ArrIndex += 1
                ' Cleared for every hairpin. A class this hairpin lacks then falls into column 0
                ' instead of keeping the previous hairpin's count.
                ReDim tmpGCStems(ElCnt - 1)
                If IsNothing(tmparr) = False Then
                    Dim tmpG As Integer
                    Dim tmpG2 As Integer
                    Dim tmpb As Integer
                    Dim tmpT As Integer
                    tmpG2 = Hairpins(n).Statistics.BulgeMaxDiff 'Zero Based index... needs one added, but verify with other routine and cancel out.
                    tmpT = Hairpins(n).Statistics.BulgeMaxSize

                    For d As Integer = 0 To UBound(tmparr)
                        tmpb = tmparr(d)
                        Dim tmpSpecs = Stats_GetSpecs(d + 1, tmpT)
                        tmpG = tmpSpecs(0)
                        Dim tmpL As Integer = tmpSpecs(1)
                        'd + 1 = index number 
                        '''tmpG actual GC count
                        '''tmpL = Size Bulges + matching Strand ()
                        Dim tmpInd As Integer = Stats_GetIndex(tmpG, tmpL, tmpLList)
                        ' The index is treated as 1-based, hence the -1.
                        tmpGCStems(tmpInd - 1) = tmpb

                    Next d
                End If
                For d As Integer = 0 To UBound(tmpGCStems)
                    ' Only the last dimension may change under ReDim Preserve, which is why counts
                    ' run along the second axis.
                    If tmpGCStems(d) > UBound(tmpaz, 2) Then
                        ReDim Preserve tmpaz(ElCnt - 1, tmpGCStems(d))
                    End If
                    tmpaz(d, tmpGCStems(d)) += 1
                Next d
            Next n
            Dim t2 As Integer = UBound(Hairpins) + 1
            'Transform to percentages...
            For d As Integer = 0 To UBound(tmpaz)
                For c As Integer = 0 To UBound(tmpaz, 2)
                    ' Relative mode divides by the number of hairpins and keeps two decimals, so 3
                    ' of 12 hairpins in a cell gives 25. Absolute mode keeps raw counts and only
                    ' turns untouched Nothing cells into 0.
                    If Me.StatSettings.StatSett_AbsNumbers = False Then
                        tmpaz(d, c) = Math.Round((100 * (tmpaz(d, c) / t2)), 2)
                    ElseIf IsNothing(tmpaz(d, c)) = True Then
                        tmpaz(d, c) = 0
                    End If
                Next
            Next
            BulgeStats = tmpaz
        End Function
        Function ResetStats()
        End Function
    End Class
    ''' <summary>
    ''' Positions are 1-based indexes into FoldString, where '(' and ')' are paired bases and '.' is
    ''' unpaired. Sequence is read with the same indexes, so both strings are expected to have the
    ''' same length.
    ''' </summary>
    Public Class Hairpin
        Private Name_Val As String
        Private StatSettings_Val As StatisticSettings
        Private ID_Val As String
        Private FoldString_Val As String
        Private Sequence_Val As String
        Private Bulges_Val() As Bulge
        Private MIRs_Val() As MIR
        Private Statistics_Val As Hairpin_Statistics
        Private Energy_Val As Single
        Property Energy() As Single
            Get
                Return Energy_Val
            End Get
            Set(ByVal value As Single)
                Energy_Val = value
            End Set
        End Property
        'Stores the statistical settings related to this hairpin
        Property StatSettings() As StatisticSettings
            Get
                Return StatSettings_Val
            End Get
            Set(ByVal value As StatisticSettings)
                StatSettings_Val = value
            End Set
        End Property
        'The id
        Property ID() As String
            Get
                Return ID_Val
            End Get
            Set(ByVal value As String)
                ID_Val = value
            End Set
        End Property
        'The bulges
        Property Bulges() As Bulge()
            Get
                'Automatically adds bulges after analyzing folding string
                If IsNothing(Bulges_Val) = True Then Me.FindBulges(0, True)
                ' FindBulges returns Nothing when no bulge is found, so for such hairpins every
                ' read repeats the scan.
                Return Bulges_Val
            End Get
            Set(ByVal value As Bulge())
                Bulges_Val = value
            End Set
        End Property
        'The name of the molecule
        Property Name() As String
            Get
                Return Name_Val
            End Get
            Set(ByVal value As String)
                Name_Val = value
            End Set
        End Property
        'The folding string
        Property FoldString() As String
            Get
                Return FoldString_Val
            End Get
            Set(ByVal value As String)
                FoldString_Val = value
            End Set
        End Property
        ''' <summary>
        ''' With SupressMirs the whole sequence is lower-cased, so any case-coded marks are lost in
        ''' the result.
        ''' </summary>
        Public Overridable Property Sequence(Optional ByVal SupressMirs As Boolean = False) As String
            'Supresses letters removed by removing predicted MIRBASE mois (lower case letters) or any other bases removed through this method
            Get
                If SupressMirs = True Then
                    Return LCase(Sequence_Val)
                Else
                    Return Sequence_Val
                End If
            End Get
            Set(ByVal value As String)
                Sequence_Val = value
            End Set
        End Property
        'Contains the hairpin mirs
        Property MIRs() As MIR()
            Get
                Return MIRs_Val
            End Get
            Set(ByVal value As MIR())
                MIRs_Val = value
            End Set
        End Property
        'Hairpin level statistics
        Property Statistics(Optional ByVal OverrideStatFoldstr As String = "") As Hairpin_Statistics
            Get
                ' An override of the same length as FoldString rebuilds statistics on every read
                ' and replaces the cached ones. Other overrides fall through to the cached
                ' statistics, which the first plain read builds.
                If OverrideStatFoldstr <> "" AndAlso Len(OverrideStatFoldstr) = Len(Me.FoldString_Val) Then
                    'This serves the goal of finding a FoldString that is already established
                    'It just sets a new one up, and analyzes it... no mapping supported
                    Me.Statistics_Val = New Hairpin_Statistics
                    Me.Statistics_Val.ParentHP = Me
                    Me.Statistics_Val.SetStats(OverrideStatFoldstr)
                ElseIf IsNothing(Me.Statistics_Val) = True Then
                    Me.Statistics_Val = New Hairpin_Statistics
                    Me.Statistics_Val.ParentHP = Me
                    Me.Statistics_Val.SetStats()
                End If
                Return Statistics_Val
            End Get
            Set(ByVal value As Hairpin_Statistics)
                Statistics_Val = value
            End Set
        End Property
        ''' <summary>
        ''' Counts both '(' and ')' and ignores spaces. '((...))' gives 4 paired and 3 unpaired.
        ''' </summary>
        Function PairedTotal() As Integer
            Return Len(FoldString.Replace(".", "").Replace(" ", ""))
        End Function
        Function UnPairedTotal() As Integer
            Return Len(FoldString.Replace("(", "").Replace(")", "").Replace(" ", ""))
        End Function
        ''' <summary>
        ''' Positions are clamped onto the left arm. A left-arm position moves to the next '(', a
        ''' right-arm position goes through FindPartner of the nearest ')' at or before it, and an
        ''' apex position becomes ApexOpenPos. The result is 2 times the paired left bases, over the
        ''' left span plus the span between the FindPartner positions of both ends, as a whole
        ''' percent.
        ''' </summary>
        Function PercPaired(Optional ByVal SPos As Integer = 1, Optional ByVal EPos As Integer = 0)
            'Returns the percentage of paired strands within a paired group. Works correctly with asymetrical stems
            'Uses only the FoldString property... in other words counts only used strands.
            If EPos = 0 Then EPos = Len(FoldString_Val)
            If SPos <= Me.ApexOpenPos Then
                SPos = InStr(SPos, Me.FoldString_Val, "(")
            ElseIf SPos >= Me.ApexClosePos Then
                SPos = FindPartner(InStrRev(Me.FoldString_Val, ")", SPos), Me.FoldString_Val)
            Else
                SPos = Me.ApexOpenPos
            End If
            If EPos <= Me.ApexOpenPos Then
                EPos = InStrRev(Me.FoldString_Val, "(", EPos)
            ElseIf EPos >= Me.ApexClosePos Then
                EPos = FindPartner(InStrRev(Me.FoldString_Val, ")", EPos), Me.FoldString_Val)
                If EPos <= SPos Then
                    SPos = EPos
                    EPos = Me.ApexOpenPos
                End If
            Else
                EPos = Me.ApexOpenPos
            End If
            ' Both ends on the same base give 0.
            If SPos = EPos Then Return 0
            Dim tmpPaired As Integer
            Dim tmpSize As Integer
            If SPos > EPos Then
                Dim tmpv As Integer = SPos
                SPos = EPos
                EPos = tmpv
            End If

            tmpPaired = 0
            For n As Integer = SPos To EPos
                'Paired Strands
                If Mid(Me.FoldString_Val, n, 1) = "(" Then tmpPaired += 1
            Next n
            tmpSize = EPos - SPos + 1
            'Enclosed Strands
            tmpSize += FindPartner(SPos, Me.FoldString_Val) - FindPartner(EPos, Me.FoldString_Val) + 1
            Return Math.Round(100 * ((2 * tmpPaired) / tmpSize), 0)
        End Function
        'Mir Functions:
        'Add one or move Mirs
        Function AddMIR(Optional ByVal NMir As MIR = Nothing)
            If IsNothing(MIRs_Val) = True Then ReDim MIRs_Val(0) Else ReDim Preserve MIRs_Val(UBound(MIRs_Val) + 1)
            Dim TmpMir As MIR 'A variable to temporary store the MIR
            If IsNothing(NMir) = False Then
                'If we actually received a MIR object then lets use it... 
                'Otherwise we start with an empty one...
                TmpMir = NMir
            Else
                TmpMir = New MIR
            End If
            MIRs_Val(UBound(MIRs_Val)) = TmpMir
            Return (MIRs_Val(UBound(MIRs_Val)))
        End Function
        'Shallow copy... anything more complex is better done manually
        Function Clone()
            Return Me.MemberwiseClone
        End Function
        Function MIRCount() As Integer
            If IsNothing(MIRs) = True Then Return 0
            Return (UBound(MIRs) + 1)
        End Function
        ''' <summary>
        ''' StartPos is 1-based and EndPos is inclusive, so a MIR at 10..31 yields 22 characters.
        ''' </summary>
        Function MIRSequence(ByVal MirSeqInd As Integer)
            If IsNothing(Me.Sequence) = False Then Return Mid(Me.Sequence, MIRs(MirSeqInd).StartPos, MIRs(MirSeqInd).Size)
            Return Nothing
        End Function
        'Size and position properties
        Overridable Function Size() As Integer
            Return Len(FoldString)
        End Function
        Function IntSize() As Integer
            Return IntEnd() - IntStart() + 1
        End Function
        ''' <summary>
        ''' Returns 0 when the string has no '(', and IntEnd does the same for ')'. '..((...))..'
        ''' gives 3 and 9, so IntSize is 7.
        ''' </summary>
        Function IntStart() As Integer
            Return InStr(Me.FoldString, "(")
        End Function
        Function IntEnd() As Integer
            Return InStrRev(Me.FoldString, ")")
        End Function
        ''' <summary>
        ''' Equals IntSize minus the apex loop. '..((...))..' gives 11 - 3 - 2 - 2 = 4.
        ''' </summary>
        Function StemSize() As Integer
            Return (Len(Me.FoldString) - ApexSize() - (Me.IntStart - 1) - (Len(Me.FoldString) - Me.IntEnd))
        End Function
        ''' <summary>
        ''' Both arm sizes include the apex brackets, so '((...))' gives 2 and 2.
        ''' </summary>
        Function LeftArmSize() As Integer
            Return Me.ApexOpenPos - Me.IntStart + 1
        End Function
        Function RightArmSize() As Integer
            Return Me.IntEnd - Me.ApexClosePos + 1
        End Function
        ''' <summary>
        ''' Last '(' before the first ')'. For '((...))' this is 2 and ApexClosePos is 6, so
        ''' ApexSize is 3 and ApexPos is 4. The string needs at least one '(' and one ')', because
        ''' InStrRev and InStr reject a start of 0.
        ''' </summary>
        Function ApexOpenPos() As Integer
            'Find position for Apex Open
            Return InStrRev(Me.FoldString, "(", InStr(Me.FoldString, ")"))
        End Function
        ''' <summary>
        ''' First ')' after the last '('. With more than one branch it belongs to a different loop
        ''' than ApexOpenPos: in '(()())' ApexOpenPos is 2 and ApexClosePos is 5.
        ''' </summary>
        Function ApexClosePos() As Integer
            'Find position for Apex Close
            Return InStr(InStrRev(Me.FoldString, "("), Me.FoldString, ")")
        End Function
        Function ApexPos() As Single
            'Return the relative Apex Position
            Return (((Me.ApexClosePos - Me.ApexOpenPos) / 2) + Me.ApexOpenPos)
        End Function
        Function ApexSize() As Single
            'Return the Apex Size (-1)
            Return Me.ApexClosePos - Me.ApexOpenPos - 1
        End Function
        ''' <summary>
        ''' Works on a copy, so FoldString itself is untouched. It starts from the apex pair, or
        ''' from the pair found at StartPos or EndPos. It then widens outward one enclosing pair at
        ''' a time while the measure chosen by Sizemode stays within MaxLen: 0 is the whole span, 1
        ''' the span minus the apex loop, 2 the longer arm, 3 the shorter arm. With Trim it returns
        ''' the kept span. Otherwise it returns the full length with every bracket outside the span
        ''' turned to '.'.
        ''' </summary>
        Function SizeFoldStr(ByVal MaxLen As Integer, Optional ByVal StartPos As Integer = 0, Optional ByVal EndPos As Integer = 0, Optional ByVal Sizemode As Single = 0, Optional ByVal Trim As Boolean = False) As String
            Dim DTSP As New Hairpin
            DTSP.FoldString = Me.FoldString
            Dim TApexOpen As Integer = DTSP.ApexOpenPos
            Dim TApexClose As Integer = DTSP.ApexClosePos
            Dim TApexSize As Integer = DTSP.ApexSize
            'Calculate to ensure that the sizeFoldstr will always have the apex in the center of the string
            Dim IntStart2 As Integer
            Dim IntEnd2 As Integer
            ' With both ends given and MaxLen 0, the span between them is masked without any
            ' widening.
            If StartPos <> 0 AndAlso EndPos <> 0 Then
                IntStart2 = InStr(StartPos, DTSP.FoldString, "(")
                IntEnd2 = InStrRev(DTSP.FoldString, ")", EndPos)
                If MaxLen = 0 Then GoTo GetAbsStringNoLen
            ElseIf StartPos = 0 AndAlso EndPos = 0 Then
                ' With no positions and no MaxLen the fold string comes back unchanged, even when
                ' Trim is set.
                If MaxLen = 0 Then Return DTSP.FoldString
                IntStart2 = TApexOpen
                IntEnd2 = TApexClose
            Else
                If StartPos <> 0 Then
                    IntStart2 = InStr(StartPos, DTSP.FoldString, "(")
                    IntEnd2 = FindPartner(IntStart2, DTSP.FoldString)
                    If MaxLen = 0 Then GoTo GetAbsStringNoLen
                ElseIf EndPos <> 0 Then
                    IntEnd2 = InStrRev(DTSP.FoldString, ")", EndPos)
                    IntStart2 = FindPartner(IntEnd2, DTSP.FoldString)
                    If MaxLen = 0 Then GoTo GetAbsStringNoLen
                End If
            End If
            'MaxLength Test... exit it it has to be exceeded
            If Sizemode = 0 Then
                If (IntEnd2 - IntStart2 + 1) > MaxLen Then GoTo AbsMinLengthReached
            ElseIf Sizemode = 1 Then
                If (IntEnd2 - IntStart2 + 1 - TApexSize) > MaxLen Then GoTo AbsMinLengthReached
            ElseIf Sizemode = 2 Then
                ' For mode 2 the starting span fails when either arm exceeds MaxLen; for mode 3 only when both do.
                If (TApexOpen - IntStart2 + 1) > MaxLen OrElse (IntEnd2 - TApexClose + 1) > MaxLen Then GoTo AbsMinLengthReached
            ElseIf Sizemode = 3 Then
                If (TApexOpen - IntStart2 + 1) > MaxLen AndAlso (IntEnd2 - TApexClose + 1) > MaxLen Then GoTo AbsMinLengthReached
            End If
            Dim FInFSTart As Integer
            Dim FInFEnd As Integer
            Dim FS_Len, FS_TLlen, FS_Left, FS_Right, FS_SideLeft, FS_SideRight As Integer
            ' Each pass takes the nearest '(' left of the current start together with its partner.
            ' The first enclosing pair that breaks the limit ends the widening, so no pair further
            ' out is tried.
            Do
                FInFSTart = InStrRev(DTSP.FoldString, "(", IntStart2 - 1)
                If FInFSTart <> 0 Then
                    FInFEnd = FindPartner(FInFSTart, DTSP.FoldString)
                    FS_TLlen = FInFEnd - FInFSTart + 1 'This includes the folding string 
                    FS_Len = FS_TLlen - TApexSize 'This includes all sides 
                    FS_Left = TApexOpen - FInFSTart + 1 'Param1 * (t2 - C + 1) 
                    FS_Right = FInFEnd - TApexClose + 1 ' Param1 * (C - t2 +1)
                    If FS_Left >= FS_Right Then
                        FS_SideLeft = FS_Left
                        FS_SideRight = FS_Right
                    Else
                        FS_SideLeft = FS_Right
                        FS_SideRight = FS_Left
                    End If
                    If Sizemode = 0 Then
                        If FS_TLlen <= MaxLen Then
                            GoTo AbsMaxLen
                        Else
                            Exit Do
                        End If
                    ElseIf Sizemode = 1 Then
                        If FS_Len <= MaxLen Then
                            GoTo AbsMaxLen
                        Else
                            Exit Do
                        End If
                    ElseIf Sizemode = 2 Then
                        If FS_SideLeft <= MaxLen Then
                            GoTo AbsMaxLen
                        Else
                            Exit Do
                        End If
                    ElseIf Sizemode = 3 Then
                        If FS_SideRight <= MaxLen Then
                            GoTo AbsMaxLen
                        Else
                            Exit Do
                        End If
                    End If
AbsMaxLen:
                    IntStart2 = FInFSTart
                    IntEnd2 = FInFEnd
                Else
                    Exit Do
                End If
            Loop Until IntStart2 = 1
GetAbsStringNoLen:
            If Trim = True Then
                DTSP.FoldString = Mid(DTSP.FoldString, IntStart2, IntEnd2 - IntStart2 + 1)
            Else
                ' Mid assignment replaces characters in place. The masked string keeps its length
                ' and stays aligned with Sequence.
                If IntStart2 > 1 Then
                    'Mask the outer extended sequence regions...
                    Mid(DTSP.FoldString, 1, IntStart2 - 1) = Replace(Mid(DTSP.FoldString, 1, IntStart2 - 1), "(", ".")
                    Mid(DTSP.FoldString, 1, IntStart2 - 1) = Replace(Mid(DTSP.FoldString, 1, IntStart2 - 1), ")", ".")
                End If
                If IntEnd2 < Len(DTSP.FoldString) Then
                    'Mask outside sequence reagions
                    Mid(DTSP.FoldString, IntEnd2 + 1, Len(DTSP.FoldString) - IntEnd2) = Replace(Mid(DTSP.FoldString, IntEnd2 + 1, Len(DTSP.FoldString) - IntEnd2), "(", ".")
                    Mid(DTSP.FoldString, IntEnd2 + 1, Len(DTSP.FoldString) - IntEnd2) = Replace(Mid(DTSP.FoldString, IntEnd2 + 1, Len(DTSP.FoldString) - IntEnd2), ")", ".")
                End If
            End If
            Return DTSP.FoldString
' The span is too large for the limit. Trim gives an empty string; otherwise the full length
' becomes all dots.
AbsMinLengthReached:
            'FoldString is too small to reach the min. length
            If Trim = True Then
                Return ""
            Else
                For n As Integer = 1 To Len(DTSP.FoldString)
                    Mid(DTSP.FoldString, n, 1) = "."
                Next
                Return DTSP.FoldString
            End If
        End Function
        'Trim to a certain size
        Function TrimFoldStr(ByVal MaxLen As Integer)
            'Should we use a mask? Or start from intermediate patterns?
            'This will lead to repetitive sequences... however and if treating degraded sequences, then it woudl lead to missed possibilities
            'We have to calculate totals from zero, or calculate in two stages... like maybe it gets tricky... but
            'Maybe we can do two Asc sweeps, one from the apex lowering and one from the limit rising going out
            Dim OuterAsc As Integer
            ' Returns a three-item array: the kept substring, its 1-based start, and its length
            ' (not its end). A MaxLen of 0, or a string no longer than MaxLen, returns (whole
            ' string, 1, its length). An apex pair whose span alone exceeds MaxLen returns
            ' (Nothing, 0, 0).
            Dim ApexTestVal As Integer
            Dim InnerSec As Integer
            Dim InnerSlt As Integer
            Dim InnerSrt As Integer
            Dim TrimOutput(2)
            Dim ZBFoldStr = Me.FoldString
            If MaxLen = 0 OrElse Len(FoldString) <= MaxLen Then
                TrimOutput(0) = ZBFoldStr
                TrimOutput(1) = 1
                TrimOutput(2) = Len(ZBFoldStr)
                Return TrimOutput
            End If
            '''''''''
            'Outer Loop
            '--Go to the farthest pair size
            '''''''''
            InnerSec = InStrRev(ZBFoldStr, "(", InStr(1, ZBFoldStr, ")"))
            InnerSlt = InStr(InStrRev(ZBFoldStr, "("), ZBFoldStr, ")")
            If InnerSlt - InnerSec + 1 > MaxLen Then
                'The apex alone exceeds the maximum length
                TrimOutput(0) = Nothing
                TrimOutput(1) = 0
                TrimOutput(2) = 0
                Return TrimOutput
            End If

            ApexTestVal = (InnerSlt - InnerSec + 1)
            InnerSrt = InnerSec
            Dim CPos2 As Integer
            Dim CSize2 As Integer
            ' Widens from the apex pair to each enclosing pair while that pair's span fits MaxLen.
            ' For '..((...))..' with MaxLen 7, the apex span 4..8 is 5. If the enclosing pair is 3
            ' and 9, it spans 7 and fits, giving ('((...))', 3, 7).
            Do
                OuterAsc = InStrRev(ZBFoldStr, "(", InnerSrt - 1)
                If OuterAsc <> 0 Then
                    CPos2 = FindPartner(OuterAsc, ZBFoldStr)
                    CSize2 = CPos2 - OuterAsc + 1
                    If CSize2 <= MaxLen Then
                        InnerSrt = OuterAsc
                        InnerSlt = CPos2
                        ' Stops at position 1, since no '(' can lie further left.
                        If InnerSrt <> 1 Then
                            Continue Do
                        End If
                    End If
                End If
                Exit Do
            Loop
            TrimOutput(0) = Mid(ZBFoldStr, InnerSrt, InnerSlt - InnerSrt + 1)
            TrimOutput(1) = InnerSrt
            TrimOutput(2) = Len(TrimOutput(0))
            Return TrimOutput
        End Function
        ''' <summary>
        ''' True only when no '(' follows the apex-opening bracket, that is when the string holds a
        ''' single branch. '(()())' returns False.
        ''' </summary>
        Function FoldStrIsAbs() As Boolean
            Dim tmpT As Integer = InStrRev(Me.FoldString, "(", InStr(Me.FoldString, ")"))
            If InStr(tmpT + 1, FoldString, "(") > 0 Then
                Return False
            Else
                Return True
            End If
        End Function
        'Obtains a fold string where sequences located outside the asc/des hairpin regions are masked with . 
        Overridable Function GetAbsFoldStr(Optional ByVal MaxLen As Integer = 0, Optional ByVal StartPos As Integer = 0, Optional ByVal EndPos As Integer = 0, Optional ByVal TrimFoldStr As Boolean = False, Optional ByVal SetMyFoldStr As Boolean = False)
            'The setmyfoldstr creates a new foldstring in the original one...
            Dim NewHP As Hairpin = Me.MemberwiseClone
            ' The working copy comes from MemberwiseClone. Assigning to its FoldString leaves this
            ' hairpin's string unchanged, but the MIRs array and its MIR objects are shared.
            ' Returns the masked or trimmed fold string, or Nothing when no hairpin fits the MIRs
            ' or the apex alone exceeds MaxLen.
            Dim MirFoundInLocation As Boolean
            ' StartPos and EndPos only mask with '.', so the length is kept.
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
            ' Same test as FoldStrIsAbs, run on the masked copy. A '(' after the apex-opening
            ' bracket means there is more than one branch.
            If InStr(InStrRev(NewHP.FoldString, "(", InStr(NewHP.FoldString, ")")) + 1, NewHP.FoldString, "(") > 0 Then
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
                    ' When only one hairpin is found, nothing more is masked here.
                    If UBound(TmpHP.Hairpins) > 0 Then
                        'Iterate changing arrays to set the smallest hairpign size
                        ReDim TmpHOSize(UBound(TmpHP.Hairpins))
                        ReDim TmpHPInd(UBound(TmpHP.Hairpins))
                        For nHP As Integer = 0 To UBound(TmpHP.Hairpins)
                            TmpHOSize(nHP) = TmpHP.Hairpins(nHP).Size
                            TmpHPInd(nHP) = nHP
                        Next nHP
                        ' Sorts the indexes by hairpin size, smallest first.
                        Array.Sort(TmpHOSize, TmpHPInd)
                        'Now start with the smallest hairpin for determination
                        If IsNothing(MIRs) = True Then
                            'If no mir is available then chose the largest hairpin as the one to use... we do not have a mir to shortlist
                            Array.Reverse(TmpHPInd)
                            ' Without MIRs the largest hairpin is chosen.
                            TmpHPOri = TmpHPInd(0)
                        Else
                            'Verify whether the regions can fit the mirs... if they cannot, we cannot mask any regions... 
                            'If the mir and affected hairpin structure matches then mask everything except that mir... 
                            'Need a list of MIRS
                            For Each cMir As MIR In MIRs
                                CompVals(cMir.StartPos, MinPos, 3, 0)
                                CompVals(cMir.EndPos, MaxPos, 1, 0)
                            Next cMir
                            MirFoundInLocation = True
                            ' Picks the first, and so smallest, hairpin whose CalcOverlap with
                            ' every MIR is not 0.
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
                                        ' ParentHPs holds 1-based indexes into Hairpins, hence the
                                        ' -1.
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
                            ' Brackets inside the chosen hairpin's apex loop are masked too, so a
                            ' nested branch there no longer counts as a second branch.
                            Mid(NewHP.FoldString, ApexOpenN + 1, ApexCloseN - ApexOpenN - 1) = Replace(Mid(NewHP.FoldString, ApexOpenN + 1, ApexCloseN - ApexOpenN - 1), "(", ".")
                            Mid(NewHP.FoldString, ApexOpenN + 1, ApexCloseN - ApexOpenN - 1) = Replace(Mid(NewHP.FoldString, ApexOpenN + 1, ApexCloseN - ApexOpenN - 1), ")", ".")
                        Else
                            ' No hairpin matched the MIRs.
                            Return Nothing
                        End If
                    End If
                End If
            End If
            'Cleanup the outer, probable non-conformities
            Dim SPos As Integer = 1
            Dim EPos As Integer = Len(NewHP.FoldString)
            Dim CPos As Integer = SPos + EPos - 1
            If IsNothing(MaxLen) = False Then
                If MaxLen <> 0 Then
                    ' TrimFoldStr gives a start and a length, and CPos turns them into an end:
                    ' start 5 with length 20 gives 24.
                    Dim tmpoArr = NewHP.TrimFoldStr(MaxLen)
                    ' The apex alone is longer than MaxLen.
                    If IsNothing(tmpoArr(0)) Then Return Nothing
                    SPos = tmpoArr(1)
                    EPos = tmpoArr(2)
                    CPos = SPos + EPos - 1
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
            ' Cuts the outer dots down to IntStart..IntEnd, and cuts Sequence at the same
            ' positions.
            If TrimFoldStr = True Then
                ISPos = NewHP.IntStart
                ICPos = NewHP.IntEnd
                IEPos = ICPos - ISPos + 1
                If ISPos > 1 OrElse ICPos < Len(NewHP.FoldString) Then
                    NewHP.FoldString = Mid(NewHP.FoldString, ISPos, IEPos)
                    NewHP.Sequence = Mid(NewHP.Sequence, ISPos, IEPos)
                End If
            End If
            ' Only with SetMyFoldStr does this hairpin change. MIR positions shift left by ISPos -
            ' 1 and are clamped to the new length, so with ISPos 11 a MIR at 15..36 moves to
            ' 5..26. ISPos stays 1 unless TrimFoldStr is set, so untrimmed calls leave MIRs in
            ' place. The MIR objects are shared with any MemberwiseClone copy, so the shift shows
            ' there as well.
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
        Function BulgeCount() As Integer
            If IsNothing(Bulges) = True Then FindBulges(0, True)
            If IsNothing(Bulges) = True Then Return 0
            Return UBound(Bulges) + 1
        End Function
        'Finds the bulges of the hairpin by walking the unpaired regions of the folding string
        Function FindBulges(Optional ByVal MaxLen As Integer = 0, Optional ByVal Set_Bulges As Boolean = False)
            Dim TmpBulges() As Bulge
            Dim PosOffset
            Dim TApexOpen, TApexClose
            Dim NewHP As Hairpin
            Dim BLOpen, BLClose, BROpen, BRClose As Integer
            Dim LDotStart, LDotEnd, RDotStart, RDotEnd As Integer
            Dim DotPos, SPos As Integer
            Dim TFoldStr
            ' Works on a copy, and a multi-branch string is first masked to one hairpin on that
            ' copy. Trimming is off there, so positions stay those of this hairpin's own fold
            ' string and the shared MIR objects do not move. Returns Nothing when no unpaired run
            ' is found outside the apex loop.
            NewHP = Me.MemberwiseClone
            If Me.FoldStrIsAbs = False Then NewHP.GetAbsFoldStr(MaxLen, 0, 0, False, True)
            TApexOpen = NewHP.ApexOpenPos
            TApexClose = NewHP.ApexClosePos
            TFoldStr = NewHP.FoldString
            ' Dots before the first '(' are never read as a bulge.
            SPos = InStr(1, TFoldStr, "(")
            Do
                DotPos = InStr(SPos, TFoldStr, ".")
                ' A dot inside the apex loop makes the scan jump past ApexClosePos.
                If (DotPos > TApexOpen) And (DotPos < TApexClose) Then
                    'Skip the apex loop
                    SPos = TApexClose
                    DotPos = InStr(SPos, TFoldStr, ".")
                End If
                If DotPos = 0 Then Exit Do
                ' A left-arm run always has a '(' after it, because ApexOpenPos lies further
                ' right. BLOpen and BLClose are the paired bases around the run, and the right
                ' side is found through their partners.
                If DotPos < TApexOpen Then
                    'Unpaired region in the left arm
                    LDotStart = DotPos
                    LDotEnd = InStr(LDotStart, TFoldStr, "(") - 1
                    BLOpen = LDotStart - 1
                    BLClose = LDotEnd + 1
                    BRClose = FindPartner(BLOpen, TFoldStr)
                    BROpen = FindPartner(BLClose, TFoldStr)
                    SPos = BLClose
                Else
                    'Unpaired region in the right arm
                    RDotStart = DotPos
                    RDotEnd = InStr(RDotStart, TFoldStr, ")") - 1
                    ' Dots after the last ')' have no closing bracket and end the scan.
                    If RDotEnd <= 0 Then Exit Do
                    BROpen = RDotStart - 1
                    BRClose = RDotEnd + 1
                    ' A bulge with dots on both arms was already stored from its left run.
                    ' Matching ROpen and RClose skip that second copy.
                    If IsNothing(TmpBulges) = False Then
                        For Each cBulge As Bulge In TmpBulges
                            If cBulge.ROpen = BROpen + PosOffset AndAlso cBulge.RClose = BRClose + PosOffset Then
                                'This bulge was already found from the left arm
                                SPos = BRClose
                                GoTo NextBulge
                            End If
                        Next cBulge
                    End If
                    BLClose = FindPartner(BROpen, TFoldStr)
                    BLOpen = FindPartner(BRClose, TFoldStr)
                    SPos = BRClose
                End If
                Dim NBulge As New Bulge
                NBulge.LOpen = BLOpen
                NBulge.LClose = BLClose
                NBulge.ROpen = BROpen
                NBulge.RClose = BRClose
                If IsNothing(TmpBulges) = True Then ReDim TmpBulges(0) Else ReDim Preserve TmpBulges(UBound(TmpBulges) + 1)
                TmpBulges(UBound(TmpBulges)) = NBulge
NextBulge:
            Loop
            If Set_Bulges = True Then Bulges = TmpBulges
            Return TmpBulges
        End Function
        'Returns a text map of the hairpin with both arms aligned
        Function Get_TextMap(Optional ByVal InclPos As Boolean = True, Optional ByVal OverrideFoldStr As String = Nothing, Optional ByVal OverrideSeqStr As String = Nothing)
            Dim TApexClose, TApexOpen
            Dim LoopSeq As String
            Dim PosNum, MidPos As Integer
            Dim TFold, TSeq As String
            Dim LoopOpen, LoopClose As Integer
            Dim LFold, LSeq As String
            Dim TmpHP As New Hairpin
            TmpHP.FoldString = Me.FoldString
            TmpHP.Sequence = Me.Sequence
            If IsNothing(OverrideSeqStr) = False Then TmpHP.Sequence = OverrideSeqStr
            If IsNothing(OverrideFoldStr) = False Then TmpHP.FoldString = OverrideFoldStr
            If TmpHP.FoldStrIsAbs = False Then TmpHP.GetAbsFoldStr(0, 0, 0, False, True)
            TFold = TmpHP.FoldString
            TSeq = TmpHP.Sequence
            ' The last '(' and the first ')' match ApexOpenPos and ApexClosePos only on a
            ' single-branch string.
            TApexOpen = InStrRev(TFold, "(")
            TApexClose = InStr(TFold, ")")
            ' Assigning to an Integer rounds halves to even. Apex brackets at 2 and 7 give 4.5,
            ' stored as 4; brackets at 2 and 6 give 4.
            MidPos = (TApexClose - TApexOpen) / 2 + TApexOpen
            Dim MapLines(3)
            Dim MapStr As String = ""
            LoopOpen = InStrRev(TFold, "(", MidPos)
            LoopClose = InStr(MidPos, TFold, ")")
            LoopSeq = Mid(TSeq, LoopOpen + 1, LoopClose - LoopOpen - 1)
            LFold = Left(TFold, LoopOpen)
            Dim PosCnt As Integer
            Dim LPosLine, LMarkLine, RPosLine, RMarkLine As String
            Dim RPosCnt As Integer
            Dim RFold As String = Right(TFold, Len(TFold) - LoopClose + 1)
            LSeq = Left(TSeq, LoopOpen)
            Dim RSeq As String = Right(TSeq, Len(TFold) - LoopClose + 1)
            ' The right arm is reversed so both arms are read from their outer ends toward the
            ' apex, one column per step.
            RFold = StrReverse(RFold)
            RSeq = StrReverse(RSeq)
            ' Stops as soon as either arm is empty.
            Do
                If Not Left(LFold, 1) = "." And Not Left(RFold, 1) = "." Then
                    'Paired on both arms
                    MapLines(0) &= " "
                    MapLines(1) &= Left(LSeq, 1)
                    MapLines(2) &= Left(RSeq, 1)
                    MapLines(3) &= " "
                    LFold = Right(LFold, Len(LFold) - 1)
                    RFold = Right(RFold, Len(RFold) - 1)
                    LSeq = Right(LSeq, Len(LSeq) - 1)
                    RSeq = Right(RSeq, Len(RSeq) - 1)
                ElseIf Left(LFold, 1) = "." And Left(RFold, 1) = "." Then
                    'Unpaired on both arms
                    MapLines(0) &= Left(LSeq, 1)
                    MapLines(1) &= " "
                    MapLines(2) &= " "
                    MapLines(3) &= Left(RSeq, 1)
                    LFold = Right(LFold, Len(LFold) - 1)
                    RFold = Right(RFold, Len(RFold) - 1)
                    LSeq = Right(LSeq, Len(LSeq) - 1)
                    RSeq = Right(RSeq, Len(RSeq) - 1)
                ElseIf Left(LFold, 1) = "." Then
                    'Unpaired on the left arm only
                    MapLines(0) &= Left(LSeq, 1)
                    MapLines(1) &= " "
                    MapLines(2) &= " "
                    MapLines(3) &= "-"
                    LFold = Right(LFold, Len(LFold) - 1)
                    LSeq = Right(LSeq, Len(LSeq) - 1)
                ElseIf Left(RFold, 1) = "." Then
                    'Unpaired on the right arm only
                    MapLines(0) &= "-"
                    MapLines(1) &= " "
                    MapLines(2) &= " "
                    MapLines(3) &= Left(RSeq, 1)
                    RFold = Right(RFold, Len(RFold) - 1)
                    RSeq = Right(RSeq, Len(RSeq) - 1)
                End If
            Loop Until RFold = "" Or LFold = ""
            'Apex loop
            Do While Len(LoopSeq) > 2
                ' The loop is folded from both ends, one base per line per column. A loop of 5
                ' bases takes two columns and leaves its middle base for the turn below.
                MapLines(0) &= Left(LoopSeq, 1)
                MapLines(1) &= " "
                MapLines(2) &= " "
                MapLines(3) &= Right(LoopSeq, 1)
                LoopSeq = Mid(LoopSeq, 2, Len(LoopSeq) - 2)
            Loop
            If Len(LoopSeq) = 2 Then
                MapLines(0) &= ""
                MapLines(1) = MapLines(1) & " " & Left(LoopSeq, 1)
                MapLines(2) = MapLines(2) & " " & Right(LoopSeq, 1)
                MapLines(3) &= ""
            ElseIf Len(LoopSeq) = 1 Then
                MapLines(0) &= ""
                MapLines(1) = MapLines(1) & " " & LoopSeq
                MapLines(2) &= " -"
                MapLines(3) &= ""
            End If
            If InclPos = True Then
                MapLines(1) &= ".." & Int(MidPos)
                For w As Integer = 1 To Len(MapLines(0)) + 1
                    LPosLine &= " "
                Next w
                LMarkLine = LPosLine
                RPosLine = LPosLine
                RMarkLine = LPosLine
                PosCnt = 0
                RPosCnt = Len(TFold) + 1
                For w As Integer = 1 To Len(MapLines(0))
                    If Mid(MapLines(0), w, 1) <> "-" Then
                        PosCnt += 1
                        If PosCnt = 1 Or PosCnt / 10 - Int(PosCnt / 10) = 0 Then
                            PosNum = PosCnt
                            Mid(LPosLine, w, Len(PosNum)) = PosNum
                            Mid(LMarkLine, w, 1) = ":"
                        End If
                    End If
                    If Mid(MapLines(3), w, 1) <> "-" Then
                        RPosCnt -= 1
                        If RPosCnt / 10 - Int(RPosCnt / 10) = 0 Then
                            PosNum = RPosCnt
                            Mid(RPosLine, w, Len(PosNum)) = PosNum
                            Mid(RMarkLine, w, 1) = ":"
                        End If
                    End If
                Next w
            End If
            If InclPos = True Then
                MapStr = MapStr & LPosLine & vbCrLf
                MapStr = MapStr & LMarkLine & vbCrLf
            End If
            MapStr = MapStr & MapLines(0)
            For w As Integer = 2 To 4
                MapStr &= vbCrLf & MapLines(w - 1)
            Next w
            If InclPos = True Then
                MapStr = MapStr & vbCrLf & RMarkLine
                MapStr = MapStr & vbCrLf & RPosLine
            End If
            Return MapStr
        End Function
        ''' <summary>
        ''' Each side is held as the two paired positions around an unpaired run, so a side's size
        ''' is the count of dots between them. LOpen 5 and LClose 8 give SizeL 2. ROpen 20 and
        ''' RClose 22 give SizeR 1, which makes SizeT 3, SizeDiff 1 and ASIndex 3.
        ''' </summary>
        Public Class Bulge 'Contains the bulges present in the hairpin
            Private LOpen_Val As Integer
            Private LClose_Val As Integer
            Private ROpen_Val As Integer
            Private RClose_Val As Integer
            Public Property LOpen() As Integer
                'Contains the position for the right part of the left bulge (fold string)
                Get
                    Return LOpen_Val
                End Get
                Set(ByVal value As Integer)
                    LOpen_Val = value
                End Set
            End Property
            Public Property LClose() As Integer
                'Contains the position for the left part of the right bulge (fold string)
                Get
                    Return LClose_Val
                End Get
                Set(ByVal value As Integer)
                    LClose_Val = value
                End Set
            End Property
            Public Property ROpen() As Integer
                'Contains the position for the left part of the right bulge (fold string)
                Get
                    Return ROpen_Val
                End Get
                Set(ByVal value As Integer)
                    ROpen_Val = value
                End Set
            End Property
            Public Property RClose() As Integer
                'Contains the position for the right part of the right bulge (fold string)
                Get
                    Return RClose_Val
                End Get
                Set(ByVal value As Integer)
                    RClose_Val = value
                End Set
            End Property
            Function BulgeType() As String
                'Returns the status of the bulge
                If Me.SizeL = Me.SizeR Then Return "Symetric"
                Return "Asymetric"
            End Function
            Function ASIndex() As Integer
                Return Me.SizeDiff * Me.SizeT
            End Function
            Function SizeL() As Integer
                'Return the size of the left bulge (fold-string)
                Return LClose - LOpen - 1
            End Function
            Function SizeR() As Integer
                'Return the size of the right bulge (fold-string)
                Return RClose - ROpen - 1
            End Function
            Function SizeT() As Integer
                'Return the size of the entire bulge
                Return Me.SizeL + Me.SizeR
            End Function
            Function SizeDiff() As Integer
                'Return the difference in size between the smallest to the biggest bulge
                Return Math.Abs(Me.SizeL - Me.SizeR)
            End Function
        End Class
        Public Class MIR 'Used to store the MIR information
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
            Public Property StartPos() As Integer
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
            Function Clone()
                Return Me.MemberwiseClone
            End Function
            Function Size() As Integer
                Return Me.EndPos - Me.StartPos + 1
            End Function
        End Class
        ''' <summary>
        ''' Statistics for one hairpin, measured against StatFoldStr, the masked and size-limited
        ''' copy built by SetStats. The StatHP_ functions read StatFoldStr, so SetStats must run
        ''' first.
        ''' </summary>
        Public Class Hairpin_Statistics
            Public StatFoldStr As String
            Public StatSeqStr As String
            Private BulgeMaxDiff_Val As Integer
            Private BulgeMaxSize_Val As Integer
            Private BulgeStats_Val
            Public ParentHP As Hairpin
            Public PerGC As Single 'Stores the percentage of GC paird nucleotides
            Public Size As Integer 'Stores the size of the molecule
            Public PercPaired As Single 'Store the percentage of paired nucleotides
            Public TLoopPos As Single 'T-loop relative position
            Public TLoopSize As Integer 'T-loop size
            Private MirMaxStartDist_Val As Integer
            Private MirMinStartDist_Val As Integer
            Private MirMinEndDist_Val As Integer
            Private MirMaxEndDist_Val As Integer
            Public MirStemStart_Val As Integer
            Public MirStemEnd_Val As Integer
            Public MirStemApexOpen_Val As Integer
            Public MirStemApexClose_Val As Integer
            Private Mir_PercGC_Val As Single 'The GC percentage of the Mir Stem
            Private Mir_PercPaired_Val As Single 'The percentage of paired to unpaired nucleotides
            Private Mir_Paired_Val As Integer
            Private Mir_UnPaired_Val As Integer
            'The Mir Stem GC percentage
            Property Mir_PercGC() As Single
                Get
                    Return Mir_PercGC_Val
                End Get
                Set(ByVal value As Single)
                    Mir_PercGC_Val = value
                End Set
            End Property
            Property Mir_PercPaired() As Single
                Get
                    Return Mir_PercPaired_Val
                End Get
                Set(ByVal value As Single)
                    Mir_PercPaired_Val = value
                End Set
            End Property
            Property Mir_Paired() As Integer
                Get
                    Return Mir_Paired_Val
                End Get
                Set(ByVal value As Integer)
                    Mir_Paired_Val = value
                End Set
            End Property
            Property Mir_UnPaired() As Integer
                Get
                    Return Mir_UnPaired_Val
                End Get
                Set(ByVal value As Integer)
                    Mir_UnPaired_Val = value
                End Set
            End Property
            Property MirStemApexOpen() As Integer
                Get
                    ' 0 doubles as not yet computed, so a stem position that really is 0 is
                    ' recomputed on every read.
                    If MirStemApexOpen_Val = 0 Then SetMirStats()
                    Return MirStemApexOpen_Val
                End Get
                Set(ByVal value As Integer)
                    MirStemApexOpen_Val = value
                End Set
            End Property
            Property MirStemApexClose() As Integer
                Get
                    If MirStemApexClose_Val = 0 Then SetMirStats()
                    Return MirStemApexClose_Val
                End Get
                Set(ByVal value As Integer)
                    MirStemApexClose_Val = value
                End Set
            End Property
            Property MirStemStart() As Integer
                Get
                    If MirStemStart_Val = 0 Then SetMirStats()
                    Return MirStemStart_Val
                End Get
                Set(ByVal value As Integer)
                    MirStemStart_Val = value
                End Set
            End Property
            Property MirStemEnd() As Integer
                Get
                    If MirStemEnd_Val = 0 Then SetMirStats()
                    Return MirStemEnd_Val
                End Get
                Set(ByVal value As Integer)
                    MirStemEnd_Val = value
                End Set
            End Property
            Property BulgeMaxDiff() As Integer
                Get
                    Return BulgeMaxDiff_Val
                End Get
                Set(ByVal value As Integer)
                    BulgeMaxDiff_Val = value
                End Set
            End Property
            Property BulgeMaxSize() As Integer
                Get
                    Return BulgeMaxSize_Val
                End Get
                Set(ByVal value As Integer)
                    BulgeMaxSize_Val = value
                End Set
            End Property
            Property BulgeStats
                Get
                    Return BulgeStats_Val
                End Get
                Set(ByVal value)
                    BulgeStats_Val = value
                End Set
            End Property
            'Distance between the Mir start and end to the hairpin region hairpin
            'These are to be calculated with relation to the hairpin structure regions
            Property MirMaxStartDist() As Integer
                Get
                    ' 0 means not yet computed, and without MIRs the value stays 0.
                    If MirMaxStartDist_Val = 0 Then
                        If IsNothing(ParentHP.MIRs) = False Then
                            SetMirDistances()
                        End If
                    End If
                    Return MirMaxStartDist_Val
                End Get
                Set(ByVal value As Integer)
                    MirMaxStartDist_Val = value
                End Set
            End Property
            Property MirMinStartDist() As Integer
                Get
                    If MirMinStartDist_Val = 0 Then
                        If IsNothing(ParentHP.MIRs) = False Then
                            SetMirDistances()
                        End If
                    End If
                    Return MirMinStartDist_Val
                End Get
                Set(ByVal value As Integer)
                    MirMinStartDist_Val = value
                End Set
            End Property
            Property MirMinEndDist() As Integer
                Get
                    If MirMinEndDist_Val = 0 Then
                        If IsNothing(ParentHP.MIRs) = False Then
                            SetMirDistances()
                        End If
                    End If
                    Return MirMinEndDist_Val
                End Get
                Set(ByVal value As Integer)
                    MirMinEndDist_Val = value
                End Set
            End Property
            Property MirMaxEndDist() As Integer
                Get
                    If MirMaxEndDist_Val = 0 Then
                        If IsNothing(ParentHP.MIRs) = False Then
                            SetMirDistances()
                        End If
                    End If
                    Return MirMaxEndDist_Val
                End Get
                Set(ByVal value As Integer)
                    MirMaxEndDist_Val = value
                End Set
            End Property
            ''' <summary>
            ''' Includes both apex brackets, unlike Hairpin.ApexSize. Apex brackets at 30 and 36
            ''' give 7 here and 5 there.
            ''' </summary>
            Function MirStem_TLoopSize()
                Return MirStemApexClose - MirStemApexOpen + 1
            End Function
            Function MirStem_StemSize()
                Return MirStem_Size() - MirStem_TLoopSize()
            End Function
            Function MirStem_Size()
                Return MirStemEnd - MirStemStart + 1
            End Function
            Function MirStem_PreMirStemSize()
                Return ParentHP.IntSize - MirStem_TLoopSize()
            End Function
            Function MirStem_BulgeCnt()
                If IsNothing(Me.ParentHP.Bulges) = True Then Return 0
                Dim Tmp = MirStem_Bulges()
                If IsNothing(Tmp) = True Then Return 0
                Return UBound(Tmp) + 1
            End Function
            ''' <summary>
            ''' Keeps bulges whose outer pair lies inside the MIR stem (LOpen at or after its start,
            ''' RClose at or before its end) and whose inner pair lies outside the stem's apex pair.
            ''' </summary>
            Function MirStem_Bulges()
                If IsNothing(Me.ParentHP.Bulges) = True Then Return Nothing
                Dim Tmp() As Hairpin.Bulge
                Dim TmpInd As Integer
                For Each cb As Hairpin.Bulge In Me.ParentHP.Bulges
                    If cb.LOpen >= Me.MirStemStart And cb.RClose <= Me.MirStemEnd Then
                        If cb.LClose <= Me.MirStemApexOpen And cb.ROpen >= Me.MirStemApexClose Then
                            TmpInd += 1
                            If IsNothing(Tmp) = True Then
                                ReDim Tmp(TmpInd - 1)
                            Else
                                ReDim Preserve Tmp(TmpInd - 1)
                            End If
                            Tmp(TmpInd - 1) = cb
                        End If
                    End If
                Next cb
                Return Tmp
            End Function
            ''' <summary>
            ''' A plain mean of the two arm percentages, not weighted by arm length. 60 on a long
            ''' arm and 40 on a short arm give 50.
            ''' </summary>
            Function MirStem_GCPercent()
                Return (MirStem_GCPercentLeft() + MirStem_GCPercentRight()) / 2
            End Function
            Function MirStem_GCPercentLeft()
                Dim TmpStr = Mid(ParentHP.Sequence(False), MirStemStart, MirStemApexOpen - MirStemStart + 1)
                Dim tmpg = PercGC(TmpStr)
                Return tmpg
            End Function
            Function MirStem_GCPercentRight()
                Dim TmpStr = Mid(ParentHP.Sequence(False), MirStemApexClose, MirStemEnd - MirStemApexClose + 1)
                Dim tmpg = PercGC(TmpStr)
                Return PercGC(TmpStr)
            End Function
            Function MirStem_PairedPercentRight()
                Dim tmpP = MirStem_PairedRight()
                Dim tmpU = MirStem_UnPairedRight()
                Return Math.Round((100 * (tmpP / (tmpP + tmpU))), 0)
            End Function
            Function MirStem_PairedPercentLeft()
                Dim tmpP = MirStem_PairedLeft()
                Dim Tmpu = MirStem_UnPairedLeft()
                Return Math.Round((100 * (tmpP / (tmpP + Tmpu))), 0)
            End Function
            Function MirStem_PairedPercent()
                Dim tmpP = MirStem_Paired()
                Dim tmpU = MirStem_UnPaired()
                Return Math.Round((100 * (tmpP / (tmpP + tmpU))), 0)
            End Function
            Function MirStem_Paired() As Integer
                Return MirStem_PairedLeft() + MirStem_PairedRight()
            End Function
            ''' <summary>
            ''' Counts every non-dot character from the stem start through the stem's apex-opening
            ''' bracket.
            ''' </summary>
            Function MirStem_PairedLeft() As Integer
                Dim tmpStr As String
                Dim tmpLR As String = Mid(ParentHP.FoldString, MirStemStart, MirStemApexOpen - MirStemStart + 1)
                tmpStr = Len(tmpLR.Replace(".", ""))
                Return tmpStr
            End Function
            Function MirStem_PairedRight() As Integer
                Dim tmpStr As String
                Dim tmpLR As String = Mid(ParentHP.FoldString, MirStemApexClose, MirStemEnd - MirStemApexClose + 1)
                tmpStr = Len(tmpLR.Replace(".", ""))
                Return tmpStr
            End Function
            Function MirStem_UnPaired() As Integer
                Return MirStem_UnPairedLeft() + MirStem_UnPairedRight()
            End Function
            Function MirStem_UnPairedLeft() As Integer
                Dim tmpStr As String
                Dim tmpLR As String = Mid(ParentHP.FoldString, MirStemStart, MirStemApexOpen - MirStemStart + 1)
                tmpStr = Len(tmpLR.Replace("(", "").Replace(")", ""))
                Return tmpStr
            End Function
            Function MirStem_UnPairedRight() As Integer
                Dim tmpStr As String
                Dim tmpLR As String = Mid(ParentHP.FoldString, MirStemApexClose, MirStemEnd - MirStemApexClose + 1)
                tmpStr = Len(tmpLR.Replace("(", "").Replace(")", ""))
                Return tmpStr
            End Function
            'Calculates the MIRStem start and end positions
            Sub SetMirStats()
                ' Only the first MIR is used. A MIR starting left of the apex places the stem
                ' start at the first '(' from its start, and the stem's apex opening at the last
                ' '(' up to its end. Otherwise the stem end is the last ')' up to the MIR end, and
                ' the apex closing is the first ')' from two positions before the MIR start.
                Dim tmpMirApexO As Integer
                Dim tmpMirApexC As Integer
                Dim tmpMirStO As Integer
                Dim tmpMirStC As Integer
                If IsNothing(Me.ParentHP.MIRs) = False Then
                    If Me.ParentHP.MIRs(0).StartPos < Me.StatHP_ApexOpen Then
                        tmpMirStO = InStr(Me.ParentHP.MIRs(0).StartPos, StatFoldStr, "(")
                        tmpMirStC = FindPartner(tmpMirStO, StatFoldStr)
                        tmpMirApexO = InStrRev(StatFoldStr, "(", Me.ParentHP.MIRs(0).EndPos)
                        tmpMirApexC = FindPartner(tmpMirApexO, StatFoldStr)
                    Else
                        tmpMirStC = InStrRev(StatFoldStr, ")", Me.ParentHP.MIRs(0).EndPos)
                        tmpMirStO = FindPartner(tmpMirStC, StatFoldStr)
                        tmpMirApexC = InStr(Me.ParentHP.MIRs(0).StartPos - 2, StatFoldStr, ")")
                        tmpMirApexO = FindPartner(tmpMirApexC, StatFoldStr)
                    End If
                Else
                    ' Without MIRs the stem starts at the next '(' from 22 positions before the
                    ' apex, clamped to 1. An apex at 40 searches from 18, and an apex at 15
                    ' searches from 1.
                    tmpMirApexO = Me.StatHP_ApexOpen
                    tmpMirApexC = Me.StatHP_ApexClose
                    'Default for the mir is the start of the hairpin with the distance of 22 nt
                    tmpMirStO = tmpMirApexO - 22
                    If tmpMirStO < 1 Then tmpMirStO = 1
                    tmpMirStO = InStr(tmpMirStO, StatFoldStr, "(")
                    tmpMirStC = FindPartner(tmpMirStO, StatFoldStr)
                End If
                MirStemStart_Val = tmpMirStO
                MirStemEnd_Val = tmpMirStC
                MirStemApexOpen_Val = tmpMirApexO
                MirStemApexClose_Val = tmpMirApexC
            End Sub
            Function StatSett() As StatisticSettings
                Return ParentHP.StatSettings
            End Function
            Function AbsNumbers() As Boolean
                Return StatSett.StatSett_AbsNumbers
            End Function
            Function MaxStemSize() As Integer
                Return StatSett.StatSett_MaxStemSize
            End Function
            Function MaxHPSize() As Integer
                Return StatSett.StatSett_MaxHPSize
            End Function
            Function NormLen() As Integer
                Return StatSett.StatSett_NormLen
            End Function
            Function SizeLim() As Integer
                Return StatSett.StatSett_SizeLim
            End Function
            Function SizeLimMode() As Integer
                Return StatSett.StatSett_SizeLimMode
            End Function
            'SetMirDistances... no modes by default in order to calculate the minimum distances.
            'Later, specify a mode to be used such as
            'Mode 0 (zero)... numeric
            Sub SetMirDistances(Optional ByVal ReportMode As Integer = 0)
                '2) The greatest minimum distance between the apex and the mir start or end
                'As well determines the greatest distance from the apex
                If IsNothing(ParentHP.MIRs) = True Then Exit Sub
                ' A MIR counts as left-arm when it starts before the apex-opening bracket and is
                ' then measured from that bracket; otherwise it is measured from the apex-closing
                ' bracket. The start distances use the MIR end farther from the apex. Apex open 50
                ' with a MIR at 20..41 gives 30 and 9; apex close 60 with a MIR at 70..91 gives 31
                ' and 10.
                Dim ts As Integer = 0
                Dim tmSt As Integer = 0
                Dim tmEo As Integer = 0
                Dim tmSo As Integer = 0
                Dim ApSt As Integer
                Dim ApSo As Integer
                'Distance from the apex
                ApSo = InStrRev(StatFoldStr, "(", InStr(StatFoldStr, ")"))
                ApSt = InStr(InStrRev(StatFoldStr, "("), StatFoldStr, ")")
                For Each cMir As Hairpin.MIR In ParentHP.MIRs
                    If cMir.StartPos < ApSo Then
                        'Find out the start/open distance (this works even when = or > in case the dist is = 0)
                        CompVals((ApSo - cMir.StartPos), ts, 3, 0)
                        CompVals((ApSo - cMir.StartPos), tmSt, 1, 0)
                        CompVals((ApSo - cMir.EndPos), tmEo, 3, 0)
                        CompVals((ApSo - cMir.EndPos), tmSo, 1, 0)
                    Else
                        'find mir start/close 
                        CompVals((cMir.EndPos - ApSt), ts, 3, 0)
                        CompVals((cMir.EndPos - ApSt), tmSt, 1, 0)
                        CompVals((cMir.StartPos - ApSt), tmEo, 3, 0)
                        CompVals((cMir.StartPos - ApSt), tmSo, 1, 0)
                    End If
                Next cMir
                MirMinStartDist_Val = ts
                MirMaxStartDist_Val = tmSt
                MirMinEndDist_Val = tmEo
                MirMaxEndDist_Val = tmSo
            End Sub
            ''' <summary>
            ''' Fills StatFoldStr and StatSeqStr, then PerGC and PercPaired. For single-branch
            ''' structures with bulges it also fills the bulge class counts. ParentHP and
            ''' ParentHP.StatSettings must be set first, because SizeLimMode, SizeLim and NormLen
            ''' are read through them.
            ''' </summary>
            Sub SetStats(Optional ByVal OverrideStatFoldstr As String = "")
                'The point of routine is to account the PerGC, Size, PercPairedRegions (PercPaired = Paired Nt/UnpairedNt (2) Nt
                'Include GC in the central cross as part of the left arm
                'Create a temporary object to work with
                Dim TmpHP As New Hairpin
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
                    If IsNothing(tmpAbsStr) = False Then TmpHP.FoldString = tmpAbsStr
                End If
                ' A SizeLimMode of 0 turns sizing off. Values 1 to 4 select SizeFoldStr modes 0 to
                ' 3, hence the -1. Untrimmed sizing masks with dots, so the length stays equal to
                ' the sequence.
                If SizeLimMode > 0 And SizeLim > 0 Then
                    'If size limit mode is > 0 then apply absolute trimfoldstr, if not... there is no need to use it, because it should already be absolute.
                    TmpHP.FoldString = TmpHP.SizeFoldStr(SizeLim, 0, 0, SizeLimMode - 1, False)
                End If
                StatFoldStr = TmpHP.FoldString
                StatSeqStr = TmpHP.Sequence

                'Supresses the masked regions by only including nucleotides that have no dot in the fold string
                'Start by setting the PerGC as an absolute value
                'Total GC / (LArmSize+TLoopSize)+RargSize
                Dim tmpStrGC As String = UCase(RNAtoDNA(TmpHP.Sequence(False).Replace(">", "").Replace("<", "")))
                'GC in paired regions = (G) % Paired. Size of arms in regards to the size of the molecule... what percentage do the arms constitute
                Dim tmpStrGCAT As String = tmpStrGC.Replace("A", "").Replace("T", "")
                ' After '<' and '>' are dropped, every character other than A and T counts toward
                ' the GC numerator. The fraction is rounded to two places before scaling, so 11 of
                ' 20 gives 0.55, stored as 55. An empty sequence gives 0 / 0, so PerGC becomes NaN
                ' rather than raising.
                PerGC = Math.Round((Len(tmpStrGCAT) / Len(tmpStrGC)), 2) * 100

                'Set Hairpin PercPaired...
                'The percentage of paired Nt in relation to the unpaired nt in the hairpin group...
                Dim tmpStr = Mid(TmpHP.FoldString, TmpHP.IntStart, TmpHP.ApexOpenPos - TmpHP.IntStart + 1) & Mid(TmpHP.FoldString, TmpHP.ApexClosePos, TmpHP.IntEnd - TmpHP.ApexClosePos + 1)
                ' Counts only the two arms, IntStart through ApexOpenPos and ApexClosePos through
                ' IntEnd. The apex loop and any outer dots are left out. A left arm of 4 with one
                ' dot and a right arm of 3 give 6 / 7, which rounds to 0.86 and is stored as 86.
                PercPaired = Math.Round(Len(tmpStr.Replace(".", "")) / Len(tmpStr), 2) * 100
                'Used for filtering purposes...
                If TmpHP.FoldStrIsAbs = False OrElse IsNothing(ParentHP.Bulges) = True Then
                    'If no bulges or not a symetric hairpin structure then set the statistics to null...
                    BulgeStats = Nothing
                    BulgeMaxDiff = 0
                    BulgeMaxSize = 0
                Else
                    ' Each bulge is weighted by NormLen / StemSize of the statistics string. A
                    ' NormLen of 0 keeps the weight at 1.
                    Dim tmpNormModifier As Double = 1
                    If IsNothing(NormLen) = False AndAlso NormLen <> 0 Then
                        '(Absolute Length/Stem Size)...
                        tmpNormModifier = NormLen / TmpHP.StemSize
                    End If
                    Dim tmpX1 As Integer = 0
                    Dim tmpX2 As Integer = 0
                    ' Bulges come from the parent's full fold string, not from StatFoldStr, so
                    ' sizing by SizeLim does not drop any here.
                    For Each cBulge As Hairpin.Bulge In ParentHP.Bulges
                        CompVals(cBulge.SizeDiff, tmpX1, 1, Nothing)
                        CompVals(cBulge.SizeT, tmpX2, 1, Nothing)
                    Next cBulge
                    ' These must be assigned before ResizeStats and BStats_GetIndex run, because
                    ' both read them.
                    BulgeMaxDiff = tmpX1
                    BulgeMaxSize = tmpX2
                    'When processing, we had to use LineList as the first variable
                    'When processing this line, we do it by hairpin not by size
                    'Manage size of Bulge 
                    '(Size of Structure) 
                    ResizeStats()
                    ' Each bulge adds Math.Round(modifier) to its slot, and Math.Round rounds
                    ' halves to even. NormLen 60 over StemSize 40 gives 1.5, counted as 2. Over 80
                    ' it gives 0.75, counted as 1. Over 120 it gives 0.5, counted as 0. Slots are
                    ' 1-based, hence tXIndex - 1.
                    Dim tXIndex As Integer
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
            'These functions global hairpin for purposes of classic style trimfoldstr
            'Returns hairpins foldstring Start
            Function StatHP_Start() As Integer
                Return InStr(StatFoldStr, "(")
            End Function
            'Returns the hairpins foldstring End
            Function StatHP_End() As Integer
                Return InStrRev(StatFoldStr, ")")
            End Function
            'Returns the hairpins foldstring ApexOpen
            Function StatHP_ApexOpen() As Integer
                Return InStrRev(StatFoldStr, "(", InStr(StatFoldStr, ")"))
            End Function
            'Returns the hairpins foldstring ApexClose
            Function StatHP_ApexClose() As Integer
                Return InStr(InStrRev(StatFoldStr, "("), StatFoldStr, ")")
            End Function
            'Returns the size of the hairpins foldstring
            Function StatHP_Size() As Integer
                Return StatHP_End() - StatHP_Start() + 1
            End Function
            'Returns the size of the hairpins left arm
            Function StatHP_LeftArmSize() As Integer
                Return StatHP_ApexOpen() - StatHP_Start() + 1
            End Function
            'Returns the size of the hairpins right arm
            Function StatHP_RightArmSize() As Integer
                Return StatHP_End() - StatHP_ApexClose() + 1
            End Function
            'Returns the percentage difference to 50% for a relative apexposition value
            Function ApexPosAssym() As Integer
                Return Math.Abs(50 - ApexPosPerc)
            End Function
            'Obtains the percentage of the arm connected to the apex by dividing the size of the smallest arm by the whole size 
            Function ApexPosPerc() As Integer
                ' Two arms of 30 give 30 / 60, so 50, and ApexPosAssym gives 0 for equal arms.
                Return Math.Round(100 * (StatHP_LeftArmSize / (StatHP_LeftArmSize + StatHP_RightArmSize)), 0)
            End Function
            'Obtains the percentage difference between the arm sizes
            Function ArmAssym() As Integer
                ' Arms of 30 and 20 give 10 / 50, so 20.
                Return Math.Round(100 * (Math.Abs(StatHP_LeftArmSize - StatHP_RightArmSize) / (StatHP_LeftArmSize + StatHP_RightArmSize)), 0)
            End Function
            'Get the maps of the statistics hairpin
            Overloads Function StatHP_Map(Optional ByVal InclPos As Boolean = True, Optional ByVal OverrideFoldStr As String = Nothing, Optional ByVal OverrideSeqStr As String = Nothing)
                ' Uses StatFoldStr and StatSeqStr unless an override is passed through.
                Dim TmpHP As New Hairpin
                TmpHP.FoldString = StatFoldStr
                TmpHP.Sequence = StatSeqStr
                Return TmpHP.Get_TextMap(InclPos, OverrideFoldStr, OverrideSeqStr)
            End Function
            'Get the sequence of the statistical hairpin
            Function StatHP_Sequence(Optional ByVal SupressMirs As Boolean = False)
                If SupressMirs = True Then
                    Return LCase(StatSeqStr)
                Else
                    Return StatSeqStr
                End If
            End Function
            Function StatBulges()
                'Gets all the bulges for this specific statistical hairpin region (only within the region)
                If IsNothing(ParentHP.Bulges) = True Then Return Nothing
                Dim TmpBulges() As Hairpin.Bulge
                ' Bulges come from the parent's full fold string. Only those lying wholly inside
                ' StatHP_Start..StatHP_End are kept.
                For Each cBulge As Hairpin.Bulge In ParentHP.Bulges
                    'Comparison using the absolute coordinates... 
                    If cBulge.LOpen >= StatHP_Start() And cBulge.RClose <= StatHP_End() Then
                        If IsNothing(TmpBulges) = True Then
                            ReDim TmpBulges(0)
                        Else
                            ReDim Preserve TmpBulges(UBound(TmpBulges) + 1)
                        End If
                        TmpBulges(UBound(TmpBulges)) = cBulge
                    End If
                Next cBulge
                Return TmpBulges
            End Function

            Function Calc_PercPaired()
            End Function
            Function SettChanged() As Boolean
            End Function
            ''' <summary>
            ''' Returns the same total as Stats_GetIndCount.
            ''' </summary>
            Function Stats_GetBounds(ByVal ElCnt As Integer)
                'Threoritically, bulge size should be significant to the bulge difference.
                'Bulge difference should index the arry by tens, hundreds and so
                'SO, while saving the size, also but the element count for each by bulge difference....
                'What array size is necessary for the element count...
                Dim tmpX
                'For whole bulge difference values
                '(Bulge Max Size - Bulge Diff)/2 + 1
                For k As Integer = 0 To BulgeMaxDiff
                    tmpX += Int((BulgeMaxSize - k) / 2)
                    If k > 0 Then tmpX += 1
                Next k
                Return tmpX
            End Function
            ''' <summary>
            ''' Total slot count, the same sum that BStats_GetIndex walks. BulgeMaxDiff 2 and
            ''' BulgeMaxSize 4 give 2 + 2 + 2 = 6. Both values must be assigned before this runs.
            ''' </summary>
            Private Function Stats_GetIndCount() As Integer
                'SizeL = ((_ind - Mid)*2)
                'Size of _Ind = ((#_Ind - Mid)*2)
                Dim tmpX
                For k As Integer = 0 To BulgeMaxDiff
                    tmpX += Int((BulgeMaxSize - k) / 2)
                    If k > 0 Then tmpX += 1
                Next k
                Return tmpX
            End Function
            ''' <summary>
            ''' Sizes BulgeStats to one cell per slot. The cells are untyped and start as Nothing.
            ''' An existing array keeps its cells under ReDim Preserve, so counts start empty only
            ''' on a fresh statistics object.
            ''' </summary>
            Function ResizeStats()
                'ReDim to the correct number of elements... according to bulge diff and bulge size
                Dim tmpReq = Stats_GetIndCount()
                Dim tmpto
                If IsNothing(BulgeStats) Then
                    ReDim tmpto(tmpReq - 1)
                    BulgeStats = tmpto
                Else
                    tmpto = BulgeStats
                    ReDim Preserve tmpto(tmpReq - 1)
                    BulgeStats = tmpto
                End If
            End Function
            ''' <summary>
            ''' Maps a bulge class to its 1-based slot in BulgeStats. Slots are grouped by size
            ''' difference. Difference d holds Int((BulgeMaxSize - d) / 2) sizes, plus one more when
            ''' d &gt; 0. With BulgeMaxSize 4, difference 0 takes sizes 2 and 4 (slots 1 and 2),
            ''' difference 1 takes sizes 1 and 3 (slots 3 and 4), and difference 2 takes sizes 2 and
            ''' 4 (slots 5 and 6).
            ''' </summary>
            Function BStats_GetIndex(ByVal SizeDiff As Integer, ByVal Size As Integer) As Integer
                'Calculate the total index items to sum before moving to the actual index
                'Actually we are dealing with a group table here...
                'Determine the first positiongroup...
                'Determine the first position in the group..
                'Actual size... in the left... left group of the difference... which corresponds to the size of the first group
                Dim b As Integer = 0
                ' Skips past every group with a smaller difference. For SizeDiff 2 and
                ' BulgeMaxSize 4, p = 0 adds 2 and p = 1 adds 1 + 1, so b is 4 before the inner
                ' count.
                For p As Integer = 0 To SizeDiff - 1
                    'How many groups of 1 and 2 are possible in each DIFF size...
                    b += Int((BulgeMaxSize - p) / 2)
                    If p > 0 Then b += 1
                Next p

                'Now add the groups in the smallest difference and size
                If SizeDiff > 0 Then
                    ' Size and SizeDiff always share parity, because SizeT is SizeL + SizeR and
                    ' SizeDiff is their difference. Stepping by 2 from SizeDiff therefore lands on
                    ' Size. For SizeDiff 2 and Size 4 the loop runs for 2 and 4, which takes b
                    ' from 4 to 6.
                    For p As Integer = SizeDiff To Size Step 2
                        b += 1
                    Next p
                Else
                    ' Symmetric classes start at size 2. A Size below 2 leaves b at 0, and after
                    ' the caller subtracts 1 no slot matches that.
                    For p As Integer = 2 To Size Step 2
                        b += 1
                    Next p
                End If
                Return b
            End Function
            ''' <summary>
            ''' Walks the slots in the same order as BStats_GetIndex and returns (size difference,
            ''' size) for slot Ind. With BulgeMaxSize 4, slot 1 gives (0, 2), slot 2 gives (0, 4),
            ''' slot 3 gives (1, 1), slot 4 gives (1, 3) and slot 5 gives (2, 2).
            ''' </summary>
            Function BStats_GetSpecs(ByVal Ind As Integer)
                Dim tmpG As Integer
                Dim tmpL As Integer
                'Return values in order of tmpG and tmpL
                tmpL = 2
                tmpG = 0
                Dim c As Integer = 1
                ' With BulgeMaxSize 1 the difference-0 group is empty, since Int(1 / 2) = 0, so
                ' the walk starts at (1, 1).
                If BulgeMaxSize = 1 Then
                    'Handles the single size cases
                    tmpL = 1
                    tmpG = 1
                Else
                    tmpL = 2
                    tmpG = 0
                End If
                c = 1
                Do
                    ' Once the size passes BulgeMaxSize the walk moves to the next difference.
                    ' That group's smallest size equals the difference itself.
                    If tmpL > BulgeMaxSize Then tmpG += 1 : tmpL = tmpG
                    If c = Ind Then Exit Do
                    c += 1
                    tmpL += 2
                Loop
                Dim tmpr(1)
                tmpr(0) = tmpG
                tmpr(1) = tmpL
                Return tmpr
            End Function
        End Class
    End Class
End Class
