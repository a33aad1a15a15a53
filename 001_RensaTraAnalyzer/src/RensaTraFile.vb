''' <summary>
''' Loads, holds and saves the result of a sliding-window hairpin scan over one sequence: a settings
''' block, a list of hairpins and the sequence itself, kept as a tab delimited text file.
''' Read_RensaTraFile fills Properties and adds each hairpin through AddHairpin, which gives it a
''' reference to that same Properties object, then turns the repeat and substructure number lists
''' into hairpin references; Write_RensaTraFile writes the same layout back. Window objects are
''' built lazily from Properties when Windows is first read and derive their coordinates from their
''' number, wrapping past the last base when Configuration is circular. The nested Hairpin type
''' likewise computes absolute positions, its sequence and its apex from OwnerProperties, and links
''' to parent, sub and repeat hairpins to form families.
''' </summary>
Public Class RensaTraFile : Inherits HairpinFile
    '/////////////////////////////////////////////////////////////////////////////
    '********* CLASS MEMBER VARIABLES **********************************************
    '/////////////////////////////////////////////////////////////////////////////
    'File Info
    Public ProgVersion, ScorAlgVersion As Single
    ''' <summary>
    ''' RensaTraFilePath is the path both Read_RensaTraFile and Write_RensaTraFile open;
    ''' SourceFileName comes from and goes to the &gt;Source: line.
    ''' </summary>
    Public SourceFileName, SourceFilePath, RensaTraFilePath As String
    'Sliding windows of the sequence, created on first access
    Private Windows_Val() As Window

    '/////////////////////////////////////////////////////////////////////////////
    '********* CLASS MEMBER SUBTYPES ***********************************************
    '/////////////////////////////////////////////////////////////////////////////
    'File Setting Properties
    Public Class RensaTraFileProperties
        ''' <summary>
        ''' As Read_RensaTraFile maps them, Configuration 0 is linear and 1 circular; Orientation 0 is
        ''' direct, 1 reverse, 2 both.
        ''' </summary>
        Public SeqID, Sequence As String
        ''' <summary>
        ''' Configuration selects between plain and wrap-around position arithmetic in Window and
        ''' Hairpin.
        ''' </summary>
        Public Orientation, Configuration As Byte
        ''' <summary>
        ''' WindowSize and StepSize fix every window's coordinates; for the Min/Max limits a value
        ''' of 0 is written as "Any" and read back as 0.
        ''' </summary>
        Public WindowSize, StepSize, MinHPSize, MaxHPSize, MinRScore, MaxRScore, MinBScore, MaxBScore As Integer
        Public noLP As Boolean
        ''' <summary>
        ''' MaxScoreLen, MaxSubLen and MaxRepLen are the limits SetCompData passes to TrimFoldStr.
        ''' </summary>
        Public MaxScoreLen, MaxSubLen, MaxRepLen, MinWinCnt As Integer
    End Class
    ''' <summary>
    ''' One shared instance: every Window and every Hairpin added through AddHairpin holds this same
    ''' reference, so replacing Properties with a new object would leave them reading the old one.
    ''' </summary>
    Public Properties As New RensaTraFileProperties

    ''' <summary>
    ''' Number is 1-based and is the only stored coordinate; start, end, size and text are
    ''' recomputed from it and OwnerProperties at every call, so they follow any later change to the
    ''' settings.
    ''' </summary>
    Public Class Window
        Public Number As Integer
        '------------------------------------------------------------
        'Pointers to RensaTraFile Properties
        '-------------------------------
        Public OwnerProperties As RensaTraFileProperties
        'Members marked as privat for dealing with NULL references
        Private Hairpins_Val() As Hairpin

        Public Function StartPos() As Integer
            ' With StepSize 50 and WindowSize 100, window 3 starts at (3-1)*50+1 = 101; window 1
            ' starts at base 1.
            StartPos = (Number - 1) * OwnerProperties.StepSize + 1
            ' Starts beyond the last base are remapped: a linear sequence snaps to a multiple of
            ' StepSize, a circular one subtracts the length once, so a start of 1001 on 1000 bases
            ' becomes 1.
            If (StartPos > Len(OwnerProperties.Sequence)) Then
                If OwnerProperties.Configuration = 0 Then
                    'Calc Start pos for Last window in non circular sequences
                    StartPos = Int(Len(OwnerProperties.Sequence) / OwnerProperties.StepSize + 1) * OwnerProperties.StepSize
                Else
                    'Calc Start Pos for Windows including the origine in circular sequences
                    StartPos = StartPos - Len(OwnerProperties.Sequence)
                End If
            End If
        End Function

        Public Function EndPos() As Integer
            ' Unwrapped end is the start plus WindowSize - 1: window 3 above ends at 200, while
            ' window 20 on 1000 bases would end at 1050 before the adjustment below.
            EndPos = (Number - 1) * OwnerProperties.StepSize + OwnerProperties.WindowSize
            If (EndPos > Len(OwnerProperties.Sequence)) Then
                ' Linear sequences clamp the last window at the final base, so it can be shorter
                ' than WindowSize; circular ones wrap, so window 20 ends at 1050 - 1000 = 50,
                ' which is then smaller than its StartPos of 951.
                If OwnerProperties.Configuration = 0 Then
                    'Calc end pos for last window in non circular sequences
                    EndPos = Len(OwnerProperties.Sequence)
                Else
                    'Cals Endpos for Windows including the origine in circular sequences
                    EndPos = EndPos - Len(OwnerProperties.Sequence)
                End If
            End If
        End Function

        Public Function Size() As Integer
            ' A circular window always spans WindowSize bases even when it wraps, which is why its
            ' size is not taken from EndPos - StartPos + 1.
            If OwnerProperties.Configuration = 1 Then
                'Simple Calc for circular sequences
                Size = OwnerProperties.WindowSize
            ElseIf OwnerProperties.Configuration = 0 Then
                ' For a clamped last window, e.g. 1000 bases, StepSize 30 and WindowSize 100,
                ' window 32 spans 931 to 1000, so Size is 70.
                Size = EndPos() - StartPos() + 1
            End If
        End Function

        Public Function OverlapsWithOrigin() As Boolean
            'Only circular Sequences can contain window overlapping the origine
            If OwnerProperties.Configuration = 1 Then
                ' Uses the raw, unwrapped coordinates instead of StartPos and EndPos, because
                ' those already fold positions back into the sequence and would hide the overlap.
                Dim WStart, [WEnd] As Integer
                WStart = (Number - 1) * OwnerProperties.StepSize + 1
                [WEnd] = (Number - 1) * OwnerProperties.StepSize + OwnerProperties.WindowSize
                ' True only when the window begins inside the sequence but its end runs past the
                ' last base, e.g. 951 to 1050 on 1000 bases; a window whose unwrapped start itself
                ' lies past the end is not counted.
                If WStart <= Len(OwnerProperties.Sequence) Then
                    If [WEnd] > Len(OwnerProperties.Sequence) Then
                        Return True
                    End If
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Orientation 1 passes the assembled text through RevCompSeq; any other value returns the
        ''' window text as it lies in the sequence.
        ''' </summary>
        Public Function GetSequence(Optional Orientation As Byte = 0) As String
            'Gets the sequence of this Window from the RensaTra Sequence (ignores foldstruck order).
            Dim lStartPos As Integer 'Left Sequence start
            Dim rEndPos As Integer 'Right Sequence end
            Dim Sequence As Object

            lStartPos = StartPos()
            rEndPos = EndPos()

            ' A wrapped circular window has EndPos below StartPos, which is how this test detects
            ' the origin.
            If rEndPos > lStartPos Then   'No Overlap with Origin
                Sequence = Mid(OwnerProperties.Sequence, lStartPos, Size())
            Else    'Overlaps with Origin
                ' Joins the tail from StartPos to the last base with the head from base 1 to
                ' EndPos: window 20 with StepSize 50 and WindowSize 100 on 1000 bases gives bases
                ' 951-1000 followed by 1-50, 100 characters in all.
                Sequence = Mid(OwnerProperties.Sequence, lStartPos, Len(OwnerProperties.Sequence) - lStartPos + 1) _
                           & Mid(OwnerProperties.Sequence, 1, rEndPos)
            End If

            If Orientation = 1 Then
                Sequence = RevCompSeq(Sequence)
            End If

            Return Sequence
        End Function


        ''' <summary>
        ''' Appends one slot to this window's hairpin list and stores either the passed hairpin
        ''' itself or a new empty Hairpin, returning the stored object so the caller can fill it in.
        ''' </summary>
        Function AddHairpin(Optional ByVal AddHP As Hairpin = Nothing) As Object
            'Initialize and extend Hairpins array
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

        Function Hairpins(Optional Orient = Nothing) As Hairpin()
            ' With no list yet, or no Orient given, the internal array itself is returned, which
            ' may be Nothing; changing its elements changes the window's own list.
            If IsNothing(Hairpins_Val) OrElse IsNothing(Orient) Then
                Return Hairpins_Val
            Else
                Dim Count As Integer = 0
                Dim Ret() As Hairpin
                ' Compares each hairpin's Orientation with Orient; if none match, Ret is never
                ' dimensioned and Nothing is returned rather than an empty array.
                For Each HP In Hairpins_Val
                    If HP.Orientation = Orient Then
                        Count += 1
                        ReDim Preserve Ret(Count - 1)
                        Ret(Count - 1) = HP
                    End If
                Next
                Return Ret
            End If
        End Function

        ''' <summary>
        ''' Turns a fold string computed for this window into Hairpin objects with sequence
        ''' coordinates. Orientation tells how FoldString lines up with the window: 0 reads it from
        ''' the window start forward, 1 from the window end backward. Returns Nothing when
        ''' FoldString is empty or when no hairpin remains.
        ''' </summary>
        Function GetHairpins(Optional Orientation As Byte = 0, Optional FoldString As String = "", Optional OnlyAbsHPs As Boolean = False) As Hairpin()
            'get start pos of Window
            Dim WinStartPos As Integer = Me.StartPos()

            Dim HP_StartPos, HP_EndPos As Object
            'Check if FoldStr is supplied, otherwise return nothing
            If FoldString = "" Then
                Return Nothing
            End If

            'Get Hairpin positions with the FindHairpins function
            Dim Boundaries As Object

            ' Boundaries is used as a two-dimensional array with one column per hairpin: rows 0
            ' and 1 hold the 1-based start and end inside FoldString, row 4 the hairpin number and
            ' row 6 the entry tested for OnlyAbsHPs.
            Boundaries = FindHairpins(FoldString, 0, 0, 0, False)
            'Check if Hairpins were found and fill WinHairpins() array
            Dim WinHairpins() As Hairpin
            If Not IsNothing(Boundaries) Then
                Dim HPCount As Integer
                Dim SubSeqSize As Object
                ' A single tHairpin is refilled on every pass, which is why each entry is stored
                ' through tHairpin.Clone rather than as tHairpin itself.
                Dim tHairpin As New Hairpin


                For HPCount = 0 To UBound(Boundaries, 2)
                    'Check if trimed Boundaries (7th column) have a value (!Nothing), if yes then skipp this hairpin
                    If OnlyAbsHPs Then
                        If Not IsNothing(Boundaries(6, HPCount)) Then
                            Continue For
                        End If
                    End If
                    'Get current start and end postions for temporal Hairpin
                    HP_StartPos = Boundaries(0, HPCount)
                    HP_EndPos = Boundaries(1, HPCount)

                    'Calc current hairpin size and fill variable in tHairpin
                    SubSeqSize = HP_EndPos - HP_StartPos + 1
                    ' The hairpin's own fold string is the slice HP_StartPos..HP_EndPos:
                    ' boundaries 5 and 40 give 36 characters starting at character 5.
                    tHairpin.FoldString = Mid(FoldString, HP_StartPos, SubSeqSize)

                    'Set Start, end and size of Hairpin regarding the Orientation
                    If Orientation = 0 Then
                        ' Direct: fold position 1 is the window's first base, so boundaries 5..40
                        ' in a window starting at 101 give StartPos 105.
                        tHairpin.StartPos = (HP_StartPos + WinStartPos) - 1
                    ElseIf Orientation = 1 Then
                        Dim EndP As Integer = Me.EndPos()
                        ' Reverse: fold position 1 is the window's last base, so the left end in
                        ' sequence coordinates comes from the right end in the fold string; window
                        ' end 200 and HP_EndPos 40 give StartPos 161, covering 161 to 196.
                        tHairpin.StartPos = (EndP - HP_EndPos) + 1
                        ' A wrapped circular window can push this below 1; adding the length folds
                        ' it back, e.g. window end 30 and HP_EndPos 40 give -9, then 991 on 1000
                        ' bases.
                        If tHairpin.StartPos <= 0 Then tHairpin.StartPos += Len(OwnerProperties.Sequence)
                    End If
                    tHairpin.Size_Val = SubSeqSize

                    'Set Number and Orientation of tHairpin
                    tHairpin.Number = Boundaries(4, HPCount)

                    ' The Orientation argument is stored so that Sequence and ApexPosAbs later
                    ' read the hairpin the same way round.
                    tHairpin.Orientation = Orientation

                    ' Growing by ReDim Preserve one slot at a time keeps the array exactly as long
                    ' as the number of hairpins kept.
                    If IsNothing(WinHairpins) Then
                        ReDim WinHairpins(0)
                    Else
                        ReDim Preserve WinHairpins(UBound(WinHairpins) + 1)
                    End If

                    'Add tHairpin to the WinHairpins() Array
                    WinHairpins(UBound(WinHairpins)) = tHairpin.Clone

                Next
            End If
            ' Stays Nothing when Boundaries is Nothing or every hairpin was skipped by OnlyAbsHPs.
            Return WinHairpins
        End Function
    End Class


    ''' <summary>
    ''' Hairpin with the extra data of this file format: number, orientation, class, parent, sub and
    ''' repeat links, scores, the windows it was found in, and a start that may run past the last
    ''' base of a circular sequence. Positions and bases are derived from Start_Val, Size_Val and
    ''' OwnerProperties, so OwnerProperties must be set, as AddHairpin does, before Sequence,
    ''' StartPos_Abs, EndPos_Abs or ApexPosAbs are called.
    ''' </summary>
    Public Class Hairpin : Inherits HairpinFile.Hairpin
        '/////////////////////////////////////////////////////////////////////////////
        '********* CLASS MEMBER VARIABLES **********************************************
        '/////////////////////////////////////////////////////////////////////////////
        Private Num_Val As Integer
        ''' <summary>
        ''' 0 for direct, 1 for reverse; the reader maps the file's "D" to 0 and every other value
        ''' to 1.
        ''' </summary>
        Private Orient_Val As Byte
        ''' <summary>
        ''' Class code; WindowCountAll treats "MM" and "RM" hairpins as masters that count their own
        ''' windows even when they have a parent.
        ''' </summary>
        Private Class_Val As String
        ''' <summary>
        ''' Parent number as read from the file's Master column; Read_RensaTraFile fills only this,
        ''' not Parent.
        ''' </summary>
        Private ParentNum_Val As Integer
        'Pointers to other Hairpins in the file
        Private Parent_Val As Hairpin
        ''' <summary>
        ''' Repeat and substructure hairpins, held as references to other hairpins of the same file
        ''' and filled by AddRepHP and AddSubHP.
        ''' </summary>
        Private Rep_Val(), Sub_Val() As Hairpin
        ''' <summary>
        ''' 1-based start in the sequence; on circular sequences it may exceed the sequence length,
        ''' which StartPos_Abs folds back.
        ''' </summary>
        Private Start_Val As Integer
        ''' <summary>
        ''' Public so the reader and Window.GetHairpins can set the length directly; Size() only
        ''' returns it.
        ''' </summary>
        Public Size_Val As Integer
        'HP Scores stuff
        Private RS_Val As Single
        Private BS_Val As Integer
        ''' <summary>
        ''' Starts True, so a hairpin counts as passing the score filter until something sets it
        ''' otherwise.
        ''' </summary>
        Public ScoreFiltPass As Boolean = True
        'Strings for storing repeat and substructure numbers while reading a file
        Public RepStr, SubStr As String
        'MaxCompRepLen, MaxCompSubLen and MaxScoreLen Subsequences start, size and addresses or accsess eases (optional)
        Public OwnerProperties As RensaTraFile.RensaTraFileProperties
        ''' <summary>
        ''' Start, 1-based within this hairpin's FoldString and Sequence, and length of the three
        ''' sub-ranges that SetCompData fills from TrimFoldStr.
        ''' </summary>
        Public RepComp_Start, RepComp_Size, SubComp_Start, SubComp_Size, Score_Start, Score_Size As Integer
        'Windows Attributes, Single window number values are depreciated by the window array to support hairpin clusters (optional)
        'Indirectly Used Hairpin Attributes (holds MaxwinCnt% or - Pos in winCntPerc%)
        Public WinCntPerc As Integer
        'Sliding Window Attributes
        Private Windows_Val() As Integer
        ''' <summary>
        ''' Other hairpins of the same cluster; within this file they are only stored and copied.
        ''' </summary>
        Private HPCluster_Val() As Hairpin
        'Hairpin Array Hit Attributes Attributes
        Private ArrayHits_Val As Class_ArrayHits
        'User interface Attributes
        Private FiltPass_Val, ArrFiltPass_Val As Boolean
        'Rank Data
        Private RankData_Val As Class_RankData


        '/////////////////////////////////////////////////////////////////////////////
        '********* CLASS MEMBER PROPERTIES *************************************************
        '/////////////////////////////////////////////////////////////////////////////

        '------------------------------------------------------------
        'Privat Member Propertries (replace by regular reasrch dependent members)
        '-----------------------------------------------------------------------
        Class Class_RankData
            Private SortVal_Val As Object
            Private RankAbs_Val As Integer
            Private RankRelRnk_Val, RankRelCnt_Val As Integer
            Public Property SortVal As Object
                Get
                    Return SortVal_Val
                End Get
                Set(value As Object)
                    SortVal_Val = value
                End Set
            End Property
            Public Property RankAbs As Integer
                Get
                    Return RankAbs_Val
                End Get
                Set(value As Integer)
                    RankAbs_Val = value
                End Set
            End Property

            ''' <summary>
            ''' With a nonzero RankRelRnk the result is RankAbs + RankRelRnk - 1, so RankAbs 5 and
            ''' RankRelRnk 3 give 7, and RankRelRnk 1 gives RankAbs itself; with RankRelRnk 0
            ''' RankAbs is returned unchanged.
            ''' </summary>
            Public Function RankRel() As Integer
                'To avoid having to reorder an entire Hairpin array after startpos has changed, the relative Rank is calculated relative to
                'its AbsRank. It can take the dimensions of RankAbs + the number of other hairpins in the same cluster.
                '(RankRel is only valid for one specific Datafield and parameter combination and pre sorted Arrays)
                If Not IsNothing(RankAbs) AndAlso RankRelRnk_Val <> 0 Then
                    Return RankAbs + (RankRelRnk_Val) - 1
                ElseIf Not IsNothing(RankAbs) Then
                    Return RankAbs
                Else
                    Return 0
                End If
            End Function
            Public Property RankRelRnk As Integer
                Get
                    Return RankRelRnk_Val
                End Get
                Set(value As Integer)
                    RankRelRnk_Val = value
                End Set
            End Property
            Public Property RankRelCnt As Integer
                Get
                    Return RankRelCnt_Val
                End Get
                Set(value As Integer)
                    RankRelCnt_Val = value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Plain holder of array hit figures with no logic of its own; within this file only
        ''' All_BestSS and All_AverSS are read, by BestSpotIndex and AverSpotIndex.
        ''' </summary>
        Class Class_ArrayHits
            Private DataArrHitCnts_Val() As Integer
            Private All_Cnt_Val, All_SpotCnt_Val, All_BestSR_Val, All_AverSR_Val, Ind_SpotCnt_Val(), Ind_BestSR_Val() As Integer
            Private All_BestSS_Val, All_AverSS_Val, All_BestSI_Val, All_AverSI_Val, Ind_BestSS_Val() As Single
            Public Property DataArrHitCnts As Integer()
                Get
                    Return DataArrHitCnts_Val
                End Get
                Set(value As Integer())
                    DataArrHitCnts_Val = value
                End Set
            End Property
            Public Property All_Cnt As Integer
                Get
                    Return All_Cnt_Val
                End Get
                Set(value As Integer)
                    All_Cnt_Val = value
                End Set
            End Property
            Public Property All_SpotCnt As Integer
                Get
                    Return All_SpotCnt_Val
                End Get
                Set(value As Integer)
                    All_SpotCnt_Val = value
                End Set
            End Property
            Public Property All_BestSR As Integer
                Get
                    Return All_BestSR_Val
                End Get
                Set(value As Integer)
                    All_BestSR_Val = value
                End Set
            End Property
            Public Property All_BestSS As Single
                Get
                    Return All_BestSS_Val
                End Get
                Set(value As Single)
                    All_BestSS_Val = value
                End Set
            End Property
            Public Property All_AverSR As Integer
                Get
                    Return All_AverSR_Val
                End Get
                Set(value As Integer)
                    All_AverSR_Val = value
                End Set
            End Property
            Public Property All_BestSI As Single
                Get
                    Return All_BestSI_Val
                End Get
                Set(value As Single)
                    All_BestSI_Val = value
                End Set
            End Property
            Public Property All_AverSI As Single
                Get
                    Return All_AverSI_Val
                End Get
                Set(value As Single)
                    All_AverSI_Val = value
                End Set
            End Property
            Public Property All_AverSS As Single
                Get
                    Return All_AverSS_Val
                End Get
                Set(value As Single)
                    All_AverSS_Val = value
                End Set
            End Property
            Public Property Ind_SpotCnt As Integer()
                Get
                    Return Ind_SpotCnt_Val
                End Get
                Set(value As Integer())
                    Ind_SpotCnt_Val = value
                End Set
            End Property
            Public Property Ind_BestSR As Integer()
                Get
                    Return Ind_BestSR_Val
                End Get
                Set(value As Integer())
                    Ind_BestSR_Val = value
                End Set
            End Property
            Public Property Ind_BestSS As Single()
                Get
                    Return Ind_BestSS_Val
                End Get
                Set(value As Single())
                    Ind_BestSS_Val = value
                End Set
            End Property
        End Class

        '------------------------------------------------------------
        'Public Member Propertries
        '-------------------------
        Public Property Number As Integer
            Get
                Return Num_Val
            End Get
            Set(value As Integer)
                Num_Val = value
            End Set
        End Property

        ''' <summary>
        ''' Sequence and ApexPosAbs branch on this value, and SortHairpins groups hairpins by it.
        ''' </summary>
        Public Property Orientation As Byte
            Get
                Return Orient_Val
            End Get
            Set(value As Byte)
                Orient_Val = value
            End Set
        End Property

        Public Property HPClass As String
            Get
                Return Class_Val
            End Get
            Set(value As String)
                Class_Val = value
            End Set
        End Property

        Public Property ParentNum As Integer
            Get
                Return ParentNum_Val
            End Get
            Set(value As Integer)
                ParentNum_Val = value
            End Set
        End Property
        ''' <summary>
        ''' Master of this hairpin's family; LocalFamily looks one level up through it, so a hairpin
        ''' whose parent has its own parent still reports its parent's family.
        ''' </summary>
        Public Property Parent As Hairpin
            Get
                Return Parent_Val
            End Get
            Set(value As Hairpin)
                Parent_Val = value
            End Set
        End Property
        Public Property Repeat_HPs As Hairpin()
            Get
                Return Rep_Val
            End Get
            Set(value As Hairpin())
                Rep_Val = value
            End Set
        End Property
        Public Property Sub_HPs As Hairpin()
            Get
                Return Sub_Val
            End Get
            Set(value As Hairpin())
                Sub_Val = value
            End Set
        End Property

        ''' <summary>
        ''' Raw start as stored, which may lie past the last base on circular sequences;
        ''' Write_RensaTraFile writes StartPos_Abs instead, so a file holds the folded value.
        ''' </summary>
        Public Property StartPos As Integer
            Get
                Return Start_Val
            End Get
            Set(value As Integer)
                Start_Val = value
            End Set
        End Property

        ''' <summary>
        ''' Overrides the base Size with the stored length, so callers through the base type also
        ''' get Size_Val.
        ''' </summary>
        Public Overrides Function Size() As Integer
            Return Size_Val
        End Function

        Public Property RefScore As Single
            Get
                Return RS_Val
            End Get
            Set(value As Single)
                RS_Val = value
            End Set
        End Property
        Public Property BasScore As Integer
            Get
                Return BS_Val
            End Get
            Set(value As Integer)
                BS_Val = value
            End Set
        End Property
        ''' <summary>
        ''' 1-based numbers of the windows this hairpin was found in; Nothing when it has none,
        ''' which WindowCount reports as 0.
        ''' </summary>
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
        ''' Reads the hairpin's bases from OwnerProperties.Sequence at every call, taking them
        ''' across the origin when the hairpin wraps.
        ''' </summary>
        Public Overrides Property Sequence(Optional ByVal SupressMirs As Boolean = False) As String
            Get
                'Mid Hairpin Sequences dont have an order.
                'To ease further use Foldstr and sequence are reordered from startpos and abpos to endpos and abs pos if startpos > endpos.
                Dim lEndPos As Integer = Me.StartPos_Abs + Size() - 1
                Dim Seq As Object

                ' Fits before the last base: a plain substring of Size bases from StartPos_Abs.
                If lEndPos <= Len(OwnerProperties.Sequence) Then
                    Seq = Mid(OwnerProperties.Sequence, StartPos_Abs, Size)
                Else
                    ' Crosses the origin: with 1000 bases, StartPos_Abs 980 and Size 50, bases
                    ' 980-1000 (21 of them) are taken here and the remaining 29 from base 1 on the
                    ' next line.
                    Seq = Mid(OwnerProperties.Sequence, StartPos_Abs, Len(OwnerProperties.Sequence) - StartPos_Abs + 1)
                    Seq &= Mid(OwnerProperties.Sequence, 1, Size() - Len(Seq))
                End If

                ' RevCompSeq is applied only after the text has been assembled, so the wrap
                ' handling above always works in sequence order.
                If Me.Orientation = 1 Then
                    Seq = RevCompSeq(Seq)
                End If

                Return Seq
            End Get
            Set(value As String)
            End Set
        End Property 'Returns absolute Sequence reregarding orientation, does not contain reversed foldstrings.

        ''' <summary>
        ''' Example: "((((...))))" has runs of 4, 3 and 4; the last "(" before the first ")" is at
        ''' 4, so the apex run starts at 5 and the result is "4,3,L,4". DeCompressFoldString
        ''' reverses this by alternating brackets and dots, which relies on the string beginning
        ''' with an opening bracket.
        ''' </summary>
        Public Shared Function CompressedFoldString(ByVal FoldStr As String) As String
            'Compresses a foldstructure string into a comma separated chain of the counts of identical characters.
            'Counting starts newly for each letter and is just continued for identical character.
            'An L is added after the count that follows the last opening bracket before the first closing bracket.
            Dim ApexStart, cC As Integer
            Dim cLetter As String
            Dim ArrCit As Integer = 1
            Dim CompStr As New System.Text.StringBuilder


            'Get position of the last opening bracket before the first closing bracket
            ApexStart = InStrRev(FoldStr, "(", InStr(FoldStr, ")"))

            ' ArrCit is the 1-based position of the current run's first character; each pass
            ' measures one run and jumps past it, so the loop runs once per run rather than per
            ' character.
            While ArrCit <= FoldStr.Length
                'Set count on 1 for new Letter
                cC = 1


                'Get current letter from FoldStr
                cLetter = FoldStr.Substring(ArrCit - 1, 1)

                'Count identical characters
                While ArrCit + cC <= FoldStr.Length AndAlso FoldStr.Substring(ArrCit + cC - 1, 1) = cLetter
                    cC += 1
                End While

                'Write Count to FoldStr
                If ArrCit > 1 Then CompStr.Append(",")
                ' The L is written right after the count of the run that starts one past
                ' ApexStart, so it always follows a count, never starts the string.
                CompStr.Append(cC)
                'Mark the apex of the hairpin
                If ArrCit = ApexStart + 1 Then CompStr.Append(",L")

                'Add next incremement
                ArrCit += cC
            End While

            Return (CompStr.ToString)
        End Function
        ''' <summary>
        ''' Instance form works on this hairpin's FoldString and leaves it unchanged.
        ''' </summary>
        Public Function CompressedFoldString() As String
            Return CompressedFoldString(FoldString)
        End Function

        ''' <summary>
        ''' Rebuilds a fold string from counts: it starts with "(", switches between the current
        ''' bracket and "." after each count, and at the L switches the bracket to ")"; "4,3,L,4"
        ''' gives four "(", three "." and four ")", i.e. "((((...))))".
        ''' </summary>
        Public Shared Function DeCompressFoldString(ByVal CompFoldStr As String) As String
            Dim TranFoldStr() As String
            Dim cHair, cC As Integer
            Dim cLetter, cFoldStr, cBracket As String
            Dim DeComStr As New System.Text.StringBuilder


            'Split incremenets
            TranFoldStr = Split(CompFoldStr, ",")
            'Initiate FoldString Letter with (
            cBracket = "("
            ' Dots are the only unpaired character produced, so any other character in the
            ' original string does not survive a compress and decompress round trip.
            cFoldStr = "."
            cLetter = cBracket
            'Convert and write out FoldStr
            For cC = 1 To TranFoldStr.Length
                'L marks the apex: continue with closing brackets
                If TranFoldStr(cC - 1) = "L" Then
                    ' Setting cLetter as well makes the very next count emit closing brackets,
                    ' whatever the alternation was on before the L.
                    cBracket = ")"
                    cLetter = cBracket
                Else
                    'Decompres FoldStruf string (no visual basic string manipulation used to increase speed)
                    For cHair = 1 To Val(TranFoldStr(cC - 1))
                        DeComStr.Append(cLetter)
                    Next

                    'Alternate between bracket and dot
                    If cLetter = cBracket Then
                        cLetter = cFoldStr
                    Else
                        cLetter = cBracket
                    End If
                End If
            Next

            Return (DeComStr.ToString)
        End Function
        ''' <summary>
        ''' Replaces FoldString in place; on an uncompressed string the result is empty, because Val
        ''' finds no number in brackets, so FoldStringIsCompressed can be checked first.
        ''' </summary>
        Public Sub DeCompressFoldString()
            FoldString = DeCompressFoldString(FoldString)
        End Sub

        ''' <summary>
        ''' A string counts as compressed when it has a comma and exactly one L; Write_RensaTraFile
        ''' uses this so an already compressed fold string is not compressed again.
        ''' </summary>
        Public Shared Function FoldStringIsCompressed(ByVal FoldStr As String) As Boolean
            If FoldStr.Contains(",") AndAlso Split(FoldStr, "L").Length = 2 Then
                Return True
            Else
                Return False
            End If
        End Function
        Public Function FoldStringIsCompressed() As Boolean
            Return FoldStringIsCompressed(FoldString)
        End Function

        '------------------------------------------------------------
        'Public Member properties
        '-------------------------
        ' Sliding Window or Continuas Window Properties
        Public Sub AddWindow(ByVal WindowNum As Integer)
            ' Goes through the Windows property to append one window number; duplicates are not
            ' checked.
            If IsNothing(Windows) Then
                ReDim Windows(0)
            Else
                ReDim Preserve Windows(UBound(Windows) + 1)
            End If

            Windows(UBound(Windows)) = WindowNum
        End Sub
        Public Function WindowCount() As Integer
            ' Number of windows this hairpin alone was found in.
            If IsNothing(Windows_Val) Then Return 0
            WindowCount = UBound(Windows_Val) + 1
        End Function
        Public Function WindowCountAll() As Integer
            ' Non-master hairpins with a parent report the parent's total; others add their own
            ' count to each sub hairpin's WindowCount. A master with 3 windows and subs with 2 and
            ' 1 gives 6, and each of those subs also reports 6; a window shared by several
            ' hairpins is counted once per hairpin.
            If HPClass <> "MM" AndAlso HPClass <> "RM" AndAlso Not IsNothing(Parent) Then
                WindowCountAll = Me.Parent.WindowCountAll()
            Else
                WindowCountAll = Me.WindowCount()
                If Not IsNothing(Sub_HPs) Then
                    For Each HP In Sub_HPs
                        WindowCountAll += HP.WindowCount
                    Next
                End If
            End If
        End Function


        ' Hairpin Family (Clustered Hairpins) Properties
        Public Function LocalFamily() As Hairpin()
            'Returns all related hairpins in the same cluster and on the same element (strand)

            'Get Master Hairpin
            Dim HP As Hairpin
            ' Family(0) is the master, which is this hairpin when it has no parent; the master's
            ' direct sub hairpins follow in their stored order.
            Dim Family(0) As Hairpin
            If IsNothing(Parent) Then
                HP = Me
            Else
                HP = Parent
            End If
            'Add Master Hairpin
            Family(0) = HP

            'Add Subhairpin
            If Not IsNothing(HP.Sub_HPs) Then
                For Each SubHP In HP.Sub_HPs
                    ReDim Preserve Family(UBound(Family) + 1)
                    Family(UBound(Family)) = SubHP
                Next
            End If

            Return Family
        End Function

        Public Function SubsAll() As Hairpin()
            'Returns all hairpins of the local family that are not longer than Me
            Dim Count As Integer
            Dim SubHPs() As Hairpin
            ' Keeps family members no longer than this hairpin, which can include the master and
            ' this hairpin itself; returns Nothing if none qualify.
            For Each HP In LocalFamily()
                If HP.Size() <= Size() Then
                    'Add Shorterhairpin
                    Count += 1
                    ReDim Preserve SubHPs(Count - 1)
                    SubHPs(Count - 1) = HP
                End If
            Next

            'Return Subhairpins
            Return SubHPs
        End Function

        Public Function WindowsAll(Optional ContainedOnly As Boolean = False) As Integer()
            'Get all windows of sub and cluster hairpins with allow the option to only return contained (shorter) hairpins
            Dim WindCnt As Integer
            Dim Windows() As Integer
            ' Concatenates the Windows arrays of the selected family members, master first;
            ' duplicates are kept, so a master in windows 3 and 4 with a sub in window 4 yields 3,
            ' 4, 4. Every selected member needs a Windows array, since UBound is taken of it.
            For Each HP In LocalFamily()
                If Not ContainedOnly OrElse HP.Size() <= Size() Then
                    'Extend Windows Array on the exact lengh (unfortunately)
                    If IsNothing(Windows) Then WindCnt = 0 Else WindCnt = UBound(Windows) + 1
                    ' The new upper bound is the current count plus the member's last index,
                    ' making room for exactly its windows before CopyTo fills them at offset
                    ' WindCnt.
                    ReDim Preserve Windows(WindCnt + UBound(HP.Windows))
                    'Add current hairpin Windows to Windows array
                    HP.Windows.CopyTo(Windows, WindCnt)
                End If
            Next

            WindowsAll = Windows
        End Function

        ''' <summary>
        ''' Appends either the given hairpin or a new one to Sub_HPs and returns it; no return type
        ''' is declared, so callers receive it as Object.
        ''' </summary>
        Public Function AddSubHP(Optional ByVal AddHP As Hairpin = Nothing)
            If IsNothing(Sub_HPs) Then
                ReDim Sub_HPs(0)
            Else
                ReDim Preserve Sub_HPs(UBound(Sub_HPs) + 1)
            End If

            If Not IsNothing(AddHP) Then
                Sub_HPs(UBound(Sub_HPs)) = AddHP
            Else
                Sub_HPs(UBound(Sub_HPs)) = New Hairpin
            End If

            AddSubHP = Sub_HPs(UBound(Sub_HPs))
        End Function
        ''' <summary>
        ''' Same pattern as AddSubHP, applied to Repeat_HPs.
        ''' </summary>
        Public Function AddRepHP(Optional ByVal AddHP As Hairpin = Nothing)
            If IsNothing(Repeat_HPs) Then
                ReDim Repeat_HPs(0)
            Else
                ReDim Preserve Repeat_HPs(UBound(Repeat_HPs) + 1)
            End If

            If Not IsNothing(AddHP) Then
                Repeat_HPs(UBound(Repeat_HPs)) = AddHP
            Else
                Repeat_HPs(UBound(Repeat_HPs)) = New Hairpin
            End If

            AddRepHP = Repeat_HPs(UBound(Repeat_HPs))
        End Function
        Public Function StartPos_Abs() As Integer
            ' Folds a start past the last base back by one sequence length: on 1000 bases, 1010
            ' becomes 10.
            If Start_Val > Len(OwnerProperties.Sequence) Then
                Return Start_Val - Len(OwnerProperties.Sequence)
            Else
                Return Start_Val
            End If
        End Function
        Public Function EndPos_Abs() As Integer
            ' The end is folded the same way: start 990 and size 30 end at 1019, reported as 19,
            ' so the result can be smaller than StartPos_Abs.
            If Start_Val + Size_Val - 1 > Len(OwnerProperties.Sequence) Then
                Return Start_Val + Size_Val - 1 - Len(OwnerProperties.Sequence)
            Else
                Return Start_Val + Size_Val - 1
            End If
        End Function

        Public Function ApexPosAbs() As Single
            Dim ApexPos_ As Single

            ' Reverse example: with StartPos 991 and Size 30, EndPos is 1020, so an ApexPos of 15
            ' lands at 1020 - 15 + 1 = 1006 before folding.
            If Me.Orientation = 0 Then
                'Direct Orientation
                ApexPos_ = Me.ApexPos + Me.StartPos - 1 'Default Hairpin ApexPos is always relative to the orientation.
            ElseIf Me.Orientation = 1 Then
                'Reverse Orientation
                ApexPos_ = Me.EndPos - Me.ApexPos() + 1
            End If

            ' Brings results back into 1..sequence length from either side with one correction, so
            ' 1006 becomes 6 on 1000 bases.
            If ApexPos_ > Len(OwnerProperties.Sequence) Then
                ApexPos_ -= Len(OwnerProperties.Sequence)
            End If

            If ApexPos_ <= 0 Then
                ApexPos_ += Len(OwnerProperties.Sequence)
            End If

            Return ApexPos_
        End Function

        ''' <summary>
        ''' Unfolded end, used by ApexPosAbs; unlike EndPos_Abs it can exceed the sequence length.
        ''' </summary>
        Public Function EndPos() As Integer
            'Calculate Ending postion (in case of truncation allways contigues)
            EndPos = Start_Val + Size_Val - 1
        End Function
        ''' <summary>
        ''' TrimFoldStr is called with each limit from OwnerProperties, and elements 1 and 2 of its
        ''' result are taken as start and length; OwnerProperties must be set first.
        ''' </summary>
        Public Sub SetCompData()
            'Sets all Hairpin attributes provided by the owner RensaTraFile properties 
            'Calculates MaxRepLen, MaxSubLen, MaxScoreLen (optional)

            Dim FoldStruct As Object

            FoldStruct = TrimFoldStr(OwnerProperties.MaxRepLen)
            RepComp_Start = FoldStruct(1)
            RepComp_Size = FoldStruct(2)

            '... + MaxSubLen Data
            FoldStruct = TrimFoldStr(OwnerProperties.MaxSubLen)
            SubComp_Start = FoldStruct(1)
            SubComp_Size = FoldStruct(2)

            '... + MaxScoreLen Data
            FoldStruct = TrimFoldStr(OwnerProperties.MaxScoreLen)
            Score_Start = FoldStruct(1)
            Score_Size = FoldStruct(2)
        End Sub

        Public Function RepComp_FoldStr() As String
            ' Slices this hairpin's FoldString at the range from SetCompData, which must have run
            ' first, since Mid raises an error for the default start of 0.
            RepComp_FoldStr = Mid(FoldString, RepComp_Start, RepComp_Size)
        End Function
        Public Function RepComp_Seq() As String
            ' Sequence() is already oriented, so for reverse hairpins the slice is cut from the
            ' text returned by RevCompSeq.
            RepComp_Seq = Mid(Sequence(), RepComp_Start, RepComp_Size)
        End Function
        Public Function RepComp_StartAbs() As Integer
            ' Adds the range's offset to the folded hairpin start: StartPos_Abs 100 and
            ' RepComp_Start 5 give 104.
            RepComp_StartAbs = StartPos_Abs + RepComp_Start - 1
        End Function

        Public Function SubComp_FoldStr() As String
            SubComp_FoldStr = Mid(FoldString, SubComp_Start, SubComp_Size)
        End Function
        Public Function SubComp_Seq() As String
            SubComp_Seq = Mid(Sequence(), SubComp_Start, SubComp_Size)
        End Function
        Public Function SubComp_StartAbs() As Integer
            SubComp_StartAbs = StartPos_Abs() + SubComp_Start - 1
        End Function

        Public Function Score_FoldStr() As String
            Score_FoldStr = Mid(FoldString, Score_Start, Score_Size)
        End Function
        Public Function Score_Seq() As String
            Score_Seq = Mid(Sequence(), Score_Start, Score_Size)
        End Function
        Public Function Score_StartAbs() As Integer
            Score_StartAbs = StartPos_Abs() + Score_Start - 1
        End Function
        Public Function Score_EndAbs() As Integer
            ' Last base of the score range: Score_StartAbs 104 with Score_Size 20 gives 123.
            Score_EndAbs = Score_StartAbs() + Score_Size - 1
        End Function

        Public Function Get_OrientStr()
            ' Any value other than 0 reads as "Reverse".
            If Me.Orientation = 0 Then
                Get_OrientStr = "Direct"
            Else
                Get_OrientStr = "Reverse"
            End If
        End Function
        Public Function Get_SubCount()
            If Not IsNothing(Sub_HPs) Then
                Get_SubCount = UBound(Sub_HPs) + 1
            Else
                Get_SubCount = 0
            End If
        End Function
        Public Function Get_RepCount()
            If Not IsNothing(Repeat_HPs) Then
                Get_RepCount = UBound(Repeat_HPs) + 1
            Else
                Get_RepCount = 0
            End If
        End Function
        ''' <summary>
        ''' Own window count plus each sub hairpin's, without the parent and class checks of
        ''' WindowCountAll; Windows must not be Nothing here.
        ''' </summary>
        Public Function Get_RelWindCount()
            Dim SumCnt As Integer
            SumCnt = UBound(Windows) + 1
            If Not IsNothing(Sub_HPs) Then
                For Each sub_hp In Sub_HPs
                    SumCnt += (UBound(sub_hp.Windows) + 1)
                Next
            End If
            Get_RelWindCount = SumCnt
        End Function
        Public Function Get_WindCount()
            Get_WindCount = UBound(Windows) + 1
        End Function

        ''' <summary>
        ''' Copies the listed fields onto TargetHP; arrays and Parent are assigned as references, so
        ''' source and target share the same Sub_HPs, Repeat_HPs, Windows and HPCluster arrays.
        ''' OwnerProperties, StatSettings, the filter flags, rank and array hit data and the
        ''' SetCompData ranges are not copied.
        ''' </summary>
        Public Function CopyTo(ByRef TargetHP As Hairpin)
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

        'Simple and Multi Result Array Hit data indexing and sesorting properties
        '------------------------------------------------------------------------
        Function BestSpotIndex()
            ' Scales All_BestSS by the square root of RefScore and rounds to two decimals: 0.8
            ' with RefScore 25 gives 4. ArrayHits must be assigned before the call.
            If IsNothing(ArrayHits.All_BestSS) Then
                Return 0
            Else
                Return Math.Round((ArrayHits.All_BestSS * (RefScore ^ 0.5)), 2)
            End If
        End Function
        Function AverSpotIndex()
            If IsNothing(ArrayHits.All_AverSS) Then
                Return 0
            Else
                ' Same scaling for All_AverSS: 0.5 with RefScore 16 gives 2.
                Return Math.Round((ArrayHits.All_AverSS * (RefScore ^ 0.5)), 2)
            End If
        End Function
    End Class

    '/////////////////////////////////////////////////////////////////////////////
    '********* CLASS MEMBER METHODS ************************************************
    '/////////////////////////////////////////////////////////////////////////////
    Public Sub New()
        'en-US DecimalSeperator Coding, everything will go wrong during conversion to a floating point without this.
        Dim ci As System.Globalization.CultureInfo
        ' Forcing en-US makes CStr and ToString write "." as the decimal separator, the form Val
        ' reads back, so scores survive a write and a later read.
        If Application.CurrentCulture.Name <> "en-US" Then
            ci = New System.Globalization.CultureInfo("en-US")
            Application.CurrentCulture = ci
        End If
    End Sub

    Public Property Windows As Window()
        Get
            ' Windows are built on first read from the current Properties and then kept; Sequence,
            ' StepSize, WindowSize and Configuration should be set before that, and assigning
            ' Nothing makes the next read rebuild them.
            If IsNothing(Windows_Val) Then
                SetWindows()
            End If
            Return Windows_Val
        End Get
        Set(value As Window())
            Windows_Val = value
        End Set
    End Property

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++ Public Member Functions and Subs +++++++++++++++++++++++
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'Input (Outside interaction) functions
    '--------------------------------------
    Function RensaTraFileName()
        ' File name part of RensaTraFilePath; this is what goes on the >File: line.
        RensaTraFileName = System.IO.Path.GetFileName(RensaTraFilePath)
    End Function
    Function WindowsCount()
        ' Reading Windows here builds the windows if they do not exist yet; a linear sequence of
        ' 50 bases or fewer gets none and gives 0.
        If IsNothing(Windows) Then Return 0
        WindowsCount = UBound(Windows) + 1
    End Function
    ''' <summary>
    ''' Orders Hairpins in place: grouped by Orientation ascending, then each group by StartPos_Abs.
    ''' VKey is first filled with orientations and sorted together with Hairpins, then refilled with
    ''' start positions in the new order, and the two ranges are sorted separately. Every element
    ''' must be a RensaTraFile.Hairpin.
    ''' </summary>
    Public Function SortHairpins()
        Dim HairpinRensaTra As RensaTraFile.Hairpin
        Dim VKey() As Object, oldOrient As Byte, PosChange As Integer
        If Not IsNothing(Hairpins) Then
            'Redimension Key array and copy orientation Value
            ReDim VKey(UBound(Hairpins))
            For i = 0 To UBound(Hairpins)
                HairpinRensaTra = Hairpins(i)
                VKey(i) = HairpinRensaTra.Orientation
            Next
            'Sort Hairpins and Values Array acording to orientaiton
            Array.Sort(VKey, Hairpins)
            'Get initial orientation and reset Poschange
            HairpinRensaTra = Hairpins(0)
            oldOrient = HairpinRensaTra.Orientation
            PosChange = 0
            ' PosChange ends at the index of the last orientation change; with orientations 0, 0,
            ' 1, 1 it is 2. If all hairpins share one orientation it stays 0, the first range sort
            ' is empty and the second sorts the whole array.
            For i = 0 To UBound(Hairpins)
                HairpinRensaTra = Hairpins(i)
                If HairpinRensaTra.Orientation <> oldOrient Then
                    PosChange = i
                    oldOrient = HairpinRensaTra.Orientation
                End If
                ' StartPos_Abs is the key, so a circular hairpin stored with a start past the last
                ' base is sorted at its folded position.
                VKey(i) = HairpinRensaTra.StartPos_Abs()
            Next
            'Sort direct hairpins from start to end
            Array.Sort(VKey, Hairpins, 0, PosChange)
            'Sort reverse hairpins from start to end
            Array.Sort(VKey, Hairpins, PosChange, UBound(Hairpins) - PosChange + 1)
        End If
    End Function
    ''' <summary>
    ''' Builds Windows_Val from scratch, numbering windows 1, 2, ... and giving each the same
    ''' Properties reference. A window is made for each start (n-1)*StepSize+1 that passes the test
    ''' below, so StepSize must be positive for the loop to end.
    ''' </summary>
    Public Function SetWindows()
        Dim lSeqSize As Integer = SequenceSize()
        Dim WindowCount As Integer

        Do
            WindowCount += 1
            'Check if new window should be created
            If Properties.Configuration = 0 Then
                ' Linear: no window may start within the last 50 bases; with 1000 bases and
                ' StepSize 50, window 19 starts at 901 and window 20 at 951 is refused, so 19
                ' windows are made.
                If (WindowCount - 1) * Properties.StepSize + 1 > lSeqSize - 50 Then Exit Do
            ElseIf Properties.Configuration = 1 Then
                ' Circular: every start up to the last base gets a window, and those near the end
                ' wrap through the origin; the same 1000 bases give 20 windows, the last spanning
                ' 951 to 50.
                If (WindowCount - 1) * Properties.StepSize + 1 > lSeqSize Then Exit Do
            End If

            'Initialize and extend Windows array
            If WindowCount = 1 Then
                ' The first window replaces any earlier array, so calling SetWindows again
                ' discards existing Window objects and the hairpins added to them.
                ReDim Windows_Val(0)
            Else
                ReDim Preserve Windows_Val(WindowCount - 1)
            End If
            'Initialize curent window
            Windows_Val(WindowCount - 1) = New Window
            Windows_Val(WindowCount - 1).Number = WindowCount
            ' Windows hold the Properties object itself, so their positions follow later changes
            ' to it.
            Windows_Val(WindowCount - 1).OwnerProperties = Properties

        Loop
    End Function
    ''' <summary>
    ''' A passed hairpin is stored itself, not a copy, and gets this file's StatSettings and
    ''' Properties. It must be a RensaTraFile.Hairpin.
    ''' </summary>
    Public Overrides Function AddHairpin(Optional ByVal SetHP As HairpinFile.Hairpin = Nothing) As Object
        ' SetHP is converted to RensaTraFile.Hairpin at run time when assigned below, so any other
        ' hairpin type raises an InvalidCastException; the new Hairpin created first is then
        ' dropped.
        Dim ThairpinRensaTra As Hairpin
        'Initialize and extend Hairpins array
        If IsNothing(Hairpins) Then
            ReDim Hairpins(0)
        Else
            ReDim Preserve Hairpins(UBound(Hairpins) + 1)
        End If

        'Initialize curent Hairpin
        ThairpinRensaTra = New Hairpin
        'Copy a passed hairpin to current hairpin
        If Not IsNothing(SetHP) Then
            ThairpinRensaTra = SetHP
        End If
        ' Setting OwnerProperties is what makes Sequence, StartPos_Abs and the other position
        ' members work; since it is a reference, hairpins added while reading see the sequence
        ' that Read_RensaTraFile stores afterwards.
        ThairpinRensaTra.StatSettings = Me.StatSettings
        ThairpinRensaTra.OwnerProperties = Properties
        'Set current hairpin in the hairpins array
        Hairpins(UBound(Hairpins)) = ThairpinRensaTra
        AddHairpin = Hairpins(UBound(Hairpins))
    End Function

    'Output (Inside interaction) functions
    '-------------------------------------
    Function Sequence() As String
        Return Properties.Sequence
    End Function
    Function SequenceSize() As Integer
        SequenceSize = Len(Properties.Sequence)
    End Function
    Function SettValToStr(ByVal SettVal As Double) As String
        ' 0 means no limit and is written as "Any"; Val("Any") is 0, so the setting reads back as
        ' 0.
        If SettVal = 0 Then
            Return "Any"
        Else
            Return SettVal.ToString
        End If
    End Function
    Function OrientToStr(ByVal OrientVal As Integer) As String
        ' Values other than 0, 1 and 2 give Nothing, so the >Orientation: line ends after the tab
        ' and the reader leaves Orientation unchanged.
        If OrientVal = 0 Then
            Return "Direct"
        ElseIf OrientVal = 1 Then
            Return "Reverse"
        ElseIf OrientVal = 2 Then
            Return "Both"
        End If
    End Function

    Function HPOrientToStr(ByVal OrientVal As Integer) As String
        ' Any value other than 0 or 1 gives Nothing; the reader maps everything but "D" back to
        ' reverse.
        If OrientVal = 0 Then
            Return "D"
        ElseIf OrientVal = 1 Then
            Return "R"
        End If
    End Function

    ''' <summary>
    ''' Fills this object from RensaTraFilePath in three passes: settings lines up to
    ''' "&gt;Hairpins:", hairpin rows up to "&gt;Sequence:", then the sequence line; afterwards
    ''' repeat and sub numbers become references. A missing file or a first line not starting with
    ''' "&gt;Program Version:" loads nothing. Hairpins are appended to any already held.
    ''' </summary>
    Sub Read_RensaTraFile()
        Dim RensaTraFile As System.IO.StreamReader
        Dim LineText, Attrib, Value As String
        Dim iCount, HPLineText As Object
        Dim SeqZwVals As Object
        Dim iSeq, iWin As Integer
        Dim iWindVals() As Integer

        ' Val does not depend on the culture, but the culture is still forced here as in New so
        ' later conversions match.
        If Application.CurrentCulture.Name <> "en-US" Then
            Application.CurrentCulture = New Globalization.CultureInfo("en-US")
        End If

        'Check if selected file really exists and if is a Mir Output file
        If System.IO.File.Exists(RensaTraFilePath) Then
            RensaTraFile = New System.IO.StreamReader(RensaTraFilePath)
            LineText = RensaTraFile.ReadLine()
            ' Only the first tab-separated field is compared; the version value on this line is
            ' picked up by the loop below, which starts with this same line.
            If Split(LineText, vbTab)(0) <> ">Program Version:" Then
                RensaTraFile.Close()
                Exit Sub
            End If

            Do
                If LineText = ">Hairpins:" Then Exit Do
                ' Blank lines are skipped; every other settings line needs a tab, since field 1 is
                ' taken without a check.
                If LineText <> "" Then
                    'Get Property Atributes and Values
                    Attrib = Split(LineText, vbTab)(0)
                    ' Labels that match no branch fall through and are ignored.
                    Value = Split(LineText, vbTab)(1)

                    'Read Properties from file
                    If Attrib = ">Program Version:" Then
                        ProgVersion = Val(Value)
                    ElseIf Attrib = ">Scoring Algorithm Version:" Then
                        ScorAlgVersion = Val(Value)
                    ElseIf Attrib = ">File:" Then
                        ' The file name is not taken from the file; RensaTraFileName derives it from
                        ' RensaTraFilePath.
                        GoTo ReadLine
                    ElseIf Attrib = ">Source:" Then
                        SourceFileName = Value
                    ElseIf Attrib = ">Orientation:" Then
                        If Value = "Direct" Then
                            Properties.Orientation = 0
                        ElseIf Value = "Reverse" Then
                            Properties.Orientation = 1
                        ElseIf Value = "Both" Then
                            Properties.Orientation = 2
                        End If
                    ElseIf Attrib = ">Configuration:" OrElse Attrib = ">Conformation:" Then
                        ' Both the >Configuration: and >Conformation: labels are accepted, and
                        ' Write_RensaTraFile writes >Conformation:; any other value leaves
                        ' Configuration unchanged.
                        If Value = "Linear" Then
                            Properties.Configuration = 0
                        ElseIf Value = "Circular" Then
                            Properties.Configuration = 1
                        End If
                    ElseIf Attrib = ">Size:" Then
                        ' Stores the length number as text in Sequence until the line after
                        ' >Sequence: replaces it with the actual bases.
                        Properties.Sequence = Val(Value)
                    ElseIf Attrib = ">WindowSize:" Then
                        Properties.WindowSize = Val(Value)
                    ElseIf Attrib = ">StepSize:" Then
                        Properties.StepSize = Val(Value)
                    ElseIf Attrib = ">MinHPSize:" Then
                        Properties.MinHPSize = Val(Value)
                    ElseIf Attrib = ">MaxHPSize:" Then
                        Properties.MaxHPSize = Val(Value)
                    ElseIf Attrib = ">MinBScore:" Then
                        Properties.MinBScore = Val(Value)
                    ElseIf Attrib = ">MaxBScore:" Then
                        Properties.MaxBScore = Val(Value)
                    ElseIf Attrib = ">MinRScore:" OrElse Attrib = ">MinScore:" Then
                        ' Both labels load into MinRScore; the writer uses >MinScore:.
                        Properties.MinRScore = Val(Value)
                    ElseIf Attrib = ">MaxRScore:" Then
                        Properties.MaxRScore = Val(Value)
                    ElseIf Attrib = ">noLP:" Then
                        ' Only the exact text "True", as Boolean.ToString writes it, sets noLP.
                        If Value = "True" Then Properties.noLP = True Else Properties.noLP = False
                    ElseIf Attrib = ">MaxScoreLen:" Then
                        Properties.MaxScoreLen = Val(Value)
                    ElseIf Attrib = ">MaxCompRepLen:" Then
                        Properties.MaxRepLen = Val(Value)
                    ElseIf Attrib = ">MaxCompSubLen:" Then
                        Properties.MaxSubLen = Val(Value)
                    End If
                End If
ReadLine:
                LineText = RensaTraFile.ReadLine
                ' Reaching the end before >Hairpins: keeps the settings read so far and loads no
                ' hairpins or sequence.
                If IsNothing(LineText) Then
                    RensaTraFile.Close()
                    Exit Sub
                End If
            Loop

            'Read Hairpins
            HPLineText = RensaTraFile.ReadLine() 'Skip the column header line
            HPLineText = RensaTraFile.ReadLine()
            iCount = 0
            ' Rows are read until the file ends or the >Sequence: marker; blank rows are skipped
            ' and not counted.
            Do Until IsNothing(HPLineText) = True OrElse HPLineText = ">Sequence:"
                If HPLineText = "" Then
                    GoTo ReadLine2
                End If
                ' iCount counts only rows read by this call, and bounds the reference pass below.
                iCount += 1

                ' A fresh Hairpin per row, since Dim ... As New inside the loop body runs on each
                ' pass. Columns follow Write_RensaTraFile: 0 number, 1 name, 2 D/R, 3 class, 4
                ' master, 5 reps, 6 subs, 7 start, 8 size, 9 RScore, 10 BScore, 11 energy, 12 fold
                ' string, 13 windows; column 14 is not read.
                Dim ThairpinRensaTra As New Hairpin
                SeqZwVals = Split(HPLineText, vbTab)
                ThairpinRensaTra.StatSettings = Me.StatSettings

                ' Val reads leading digits, so a non-numeric field gives 0; a hairpin numbered 0
                ' is later skipped by Write_RensaTraFile.
                ThairpinRensaTra.Number = Val(SeqZwVals(0))
                ThairpinRensaTra.Name = SeqZwVals(1)
                If SeqZwVals(2) = "D" Then
                    ThairpinRensaTra.Orientation = 0
                Else
                    ThairpinRensaTra.Orientation = 1
                End If
                ThairpinRensaTra.HPClass = SeqZwVals(3)
                ' An empty Master column stores 0, meaning no parent.
                If SeqZwVals(4) <> "" Then
                    ThairpinRensaTra.ParentNum = Val(SeqZwVals(4))
                Else
                    ThairpinRensaTra.ParentNum = 0
                End If
                'Store Repeat And Substructre numbers as strings
                ThairpinRensaTra.RepStr = SeqZwVals(5)
                ThairpinRensaTra.SubStr = SeqZwVals(6)
                ' The start is read as written, which is the folded StartPos_Abs.
                ThairpinRensaTra.StartPos = Val(SeqZwVals(7))
                ThairpinRensaTra.Size_Val = Val(SeqZwVals(8))
                ThairpinRensaTra.RefScore = Val(SeqZwVals(9))
                ThairpinRensaTra.BasScore = Val(SeqZwVals(10))
                ThairpinRensaTra.Energy = Val(SeqZwVals(11))
                ' Kept as in the file, which may be the compressed form; DeCompressFoldString
                ' expands it.
                ThairpinRensaTra.FoldString = SeqZwVals(12)

                'Read Windows Values from the corresponding row
                If SeqZwVals(13) <> "" Then

                    ' Split on ", " to match the separator Write_RensaTraFile uses.
                    ReDim iWindVals(UBound(Split(SeqZwVals(13), ", ")))
                    ' The list "3, 4, 5" becomes {3, 4, 5}; a list separated by commas alone is
                    ' read as one piece, and Val of "3,4" gives only 3.
                    For iWin = 0 To UBound(Split(SeqZwVals(13), ", "))
                        iWindVals(iWin) = Val(Split(SeqZwVals(13), ", ")(iWin))
                    Next
                    ThairpinRensaTra.Windows = iWindVals
                Else
                    ' No windows are stored as Nothing, which WindowCount reports as 0.
                    ThairpinRensaTra.Windows = Nothing
                End If

                'Add Hairpin to RensaTraFile Class
                AddHairpin(ThairpinRensaTra)
ReadLine2:
                HPLineText = RensaTraFile.ReadLine()
            Loop

            ' The line after >Sequence: is the sequence; if the file ended instead, ReadLine gives
            ' Nothing.
            Properties.Sequence = RensaTraFile.ReadLine()
            RensaTraFile.Close()

            'Convert Numbers in RepStr and SubStr from string to references of the hairpins
            For iSeq = 0 To CInt(iCount - 1)
                Dim ThairpinRensaTra As Hairpin
                ' Indexes by iSeq from 0, so this pass presumes Hairpins held nothing before the
                ' call.
                ThairpinRensaTra = Hairpins(iSeq)

                'Get and add repeat HPs to the current Hairpin
                If ThairpinRensaTra.RepStr <> "" Then
                    ' Each listed number n is resolved to Hairpins(n - 1), so rows must be
                    ' numbered 1, 2, ... in file order for the links to reach the intended
                    ' hairpins; a number beyond the row count raises an IndexOutOfRangeException.
                    For Each RepVal In Split(ThairpinRensaTra.RepStr, ", ")
                        ThairpinRensaTra.AddRepHP(Hairpins(Val(RepVal) - 1))
                    Next
                End If

                'Get and add sub HPs to the current Hairpin
                If ThairpinRensaTra.SubStr <> "" Then
                    ' Sub links are resolved the same way; Parent itself is not set from the
                    ' Master column.
                    For Each SubVal In Split(ThairpinRensaTra.SubStr, ", ")
                        ThairpinRensaTra.AddSubHP(Hairpins(Val(SubVal) - 1))
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fields are tab separated and lists use ", ", both matching what Read_RensaTraFile splits on.
    ''' </summary>
    Sub Write_RensaTraFile(Optional WinCntPerc As Boolean = False, Optional CompressFoldstrings As Boolean = True, Optional SeqOverrideStr As String = "")
        'Writes the settings, the hairpins and the sequence as a tab delimited text file to RensaTraFilePath.

        Dim RensaTraFile As System.IO.StreamWriter
        Dim formattedfoldstring As String
        Dim ParentStr, SubsStr, RepsStr, WindsStr As String
        Dim iwin As Integer
        Dim ConfigFtr As String
        Dim tHairpinRensaTra, shairpinRensaTra, QuHairpinRensaTra As Hairpin

        ' Forces en-US so CStr of scores writes "." as the separator that Val reads back.
        If System.Windows.Forms.Application.CurrentCulture.Name <> "en-US" Then
            Application.CurrentCulture = New Globalization.CultureInfo("en-US")
        End If

        'Configure circularity Property vs. RensaTra file string
        If Properties.Configuration = 0 Then
            ConfigFtr = "Linear"
        ElseIf Properties.Configuration = 1 Then
            ConfigFtr = "Circular"
        End If

        'Open File
        RensaTraFile = New System.IO.StreamWriter(RensaTraFilePath)
        ' Finally closes the writer even when a write fails, leaving a partly written file;
        ' opening a StreamWriter on a path overwrites any existing file.
        Try

            ' Write Run information
            RensaTraFile.WriteLine(">Program Version:" + vbTab + CStr(ProgVersion))
            RensaTraFile.WriteLine(">Scoring Algorithm Version:" + vbTab + CStr(ScorAlgVersion))
            RensaTraFile.WriteLine(">File:" + vbTab & RensaTraFileName())
            RensaTraFile.WriteLine(">Source:" + vbTab + SourceFileName)
            RensaTraFile.WriteLine(">Orientation:" + vbTab + OrientToStr(Properties.Orientation))
            RensaTraFile.WriteLine(">Conformation:" + vbTab + ConfigFtr)
            ' Writes the sequence length; on reading this is replaced by the sequence itself.
            RensaTraFile.WriteLine(">Size:" + vbTab + CStr(Len(Properties.Sequence)))
            RensaTraFile.WriteLine(">WindowSize:" + vbTab + CStr(Properties.WindowSize))
            RensaTraFile.WriteLine(">StepSize:" + vbTab + CStr(Properties.StepSize))
            ' Zero limits are written as "Any" through SettValToStr.
            RensaTraFile.WriteLine(">MinHPSize:" + vbTab + SettValToStr(Properties.MinHPSize))
            RensaTraFile.WriteLine(">MaxHPSize:" + vbTab + SettValToStr(Properties.MaxHPSize))
            ' Written under the >MinScore: label, which the reader maps to MinRScore.
            RensaTraFile.WriteLine(">MinScore:" + vbTab + SettValToStr(Properties.MinRScore))
            RensaTraFile.WriteLine(">MaxRScore:" + vbTab + SettValToStr(Properties.MaxRScore))
            RensaTraFile.WriteLine(">MinBScore:" + vbTab + SettValToStr(Properties.MinBScore))
            RensaTraFile.WriteLine(">MaxBScore:" + vbTab + SettValToStr(Properties.MaxBScore))
            RensaTraFile.WriteLine(">noLP:" + vbTab + Properties.noLP.ToString)
            RensaTraFile.WriteLine(">MaxScoreLen:" + vbTab + SettValToStr(Properties.MaxScoreLen))
            RensaTraFile.WriteLine(">MaxCompRepLen:" + vbTab + SettValToStr(Properties.MaxRepLen))
            RensaTraFile.WriteLine(">MaxCompSubLen:" + vbTab + SettValToStr(Properties.MaxSubLen))
            ' Blank line before the hairpin block; the reader skips blank lines.
            RensaTraFile.WriteLine()

            'Write Hairpins

            RensaTraFile.WriteLine(">Hairpins:")
            ' Column header row; the reader skips it, reads columns 0 to 13 and does not read
            ' >ApexPos.
            RensaTraFile.WriteLine(">Number" + vbTab + ">Name" + vbTab + ">Orient" + vbTab + ">Class" + vbTab + ">Master" + vbTab + ">Reps" + vbTab + ">Subs" _
                               + vbTab + ">Start" + vbTab + ">Size" + vbTab + ">Rscore" + vbTab + ">Bscore" + vbTab + ">Energy" + vbTab + ">Foldstr" _
                               + vbTab + ">Windows" + vbTab + ">ApexPos")

            If Not IsNothing(Hairpins) Then
                'Write Hairpins Stored in the RensaTraFile as multilined
                For Each tHairpinRensaTra In Hairpins

                    ' Lists are rebuilt per hairpin as ", " separated numbers, the form the reader
                    ' splits on.
                    SubsStr = ""
                    RepsStr = ""
                    WindsStr = ""


                    ' Subs and repeats are written by Number, so numbers must match row positions
                    ' for the reader to relink them.
                    If Not IsNothing(tHairpinRensaTra.Sub_HPs) Then
                        For Each shairpinRensaTra In tHairpinRensaTra.Sub_HPs
                            If SubsStr <> "" Then SubsStr += ", "
                            SubsStr += CStr(shairpinRensaTra.Number)
                        Next
                    End If

                    If Not IsNothing(tHairpinRensaTra.Repeat_HPs) Then
                        For Each QuHairpinRensaTra In tHairpinRensaTra.Repeat_HPs
                            If RepsStr <> "" Then RepsStr += ", "
                            RepsStr += CStr(QuHairpinRensaTra.Number)
                        Next
                    End If

                    If Not IsNothing(tHairpinRensaTra.Windows) Then
                        For Each iwin In tHairpinRensaTra.Windows
                            If WindsStr <> "" Then WindsStr += ", "
                            WindsStr += CStr(iwin)
                        Next
                    End If

                    ' Hairpins with Number 0 are left out of the file.
                    If tHairpinRensaTra.Number <> 0 Then
                        ' Fold strings are compressed unless compression is turned off or the
                        ' string already has the compressed form.
                        If Not CompressFoldstrings OrElse Hairpin.FoldStringIsCompressed(tHairpinRensaTra.FoldString) Then
                            formattedfoldstring = tHairpinRensaTra.FoldString
                        Else
                            formattedfoldstring = Hairpin.CompressedFoldString(tHairpinRensaTra.FoldString)
                        End If
                        ' The Master column holds the parent's number, or stays empty without a
                        ' parent; the reader stores it in ParentNum.
                        If IsNothing(tHairpinRensaTra.Parent) Then
                            ParentStr = ""
                        Else
                            ParentStr = CStr(tHairpinRensaTra.Parent.Number)
                        End If

                        'Write out HP attributes separated by tabulators in one row
                        RensaTraFile.WriteLine(CStr(tHairpinRensaTra.Number) & vbTab & tHairpinRensaTra.Name & vbTab & HPOrientToStr(tHairpinRensaTra.Orientation) & vbTab & tHairpinRensaTra.HPClass & vbTab _
                                           & ParentStr & vbTab & RepsStr & vbTab & SubsStr & vbTab & CStr(tHairpinRensaTra.StartPos_Abs()) _
                                           & vbTab & CStr(tHairpinRensaTra.Size()) & vbTab & CStr(tHairpinRensaTra.RefScore) & vbTab _
                                           & CStr(tHairpinRensaTra.BasScore) & vbTab & CStr(tHairpinRensaTra.Energy) & vbTab & formattedfoldstring _
                                           & vbTab & WindsStr & vbTab & CStr(tHairpinRensaTra.ApexPos()))

                    End If
                Next
            End If

            RensaTraFile.WriteLine()
            RensaTraFile.WriteLine(">Sequence:")
            ' SeqOverrideStr, when not empty, is written in place of the stored sequence and is
            ' what a later read loads as Sequence.
            If SeqOverrideStr = "" Then
                RensaTraFile.WriteLine(Sequence)
            Else
                RensaTraFile.WriteLine(SeqOverrideStr)
            End If
            RensaTraFile.WriteLine(">End Sequence")
            ' The last line has no line break, since Write is used instead of WriteLine.
            RensaTraFile.Write((">End of File"))
        Finally
            RensaTraFile.Close()
        End Try

    End Sub

End Class
