' Models an RNA hairpin as a sequence plus a dot-bracket fold string of the same length, where "("
' and ")" mark paired bases and "." marks unpaired ones. The apex is the last "(" and the first
' ")" of the current FoldString, and it divides the fold into left arm, terminal loop and right
' arm. Sub-regions, bulges, miRNA arm type and the text drawing are all computed from those two
' positions. MIR objects added through AddMir keep a back-reference to the hairpin, and
' HPSubRegion and Regions turn their positions into ranges, shifting them by Trimmed5 once the
' fold string differs from the original. Bulges are found lazily by scanning the fold string and
' stay cached until TrimSize is set, while Get_TextMap highlights a region in upper case and hands
' the sequence to TextMap to draw.
Imports VallaLor.Hairpin.MIR.MirType

Public Class Hairpin
    Public Name As String
    ''' <summary>
    ''' Raw sequence as stored; the Sequence getter may return a converted copy instead, leaving
    ''' this value unchanged.
    ''' </summary>
    Private Sequence_Val As String
    Private Size_Val As String
    Private Bulges_Val() As Bulge
    Public FoldString As String
    Private TrimSize_Val As Integer
    ''' <summary>
    ''' Subtracted from MIR positions to map them onto the current fold string whenever it no longer
    ''' equals the original; Trimmed3 also uses it.
    ''' </summary>
    Public Trimmed5 As Integer
    Public MIRs() As MIR
    ''' <summary>
    ''' Kept apart from FoldString so TrimSize can restore it and so the region code can tell that
    ''' the current fold has been changed.
    ''' </summary>
    Private Orig_FoldString As String
    Private Orig_Sequence As String

    Public RegionStart
    Public RegionEnd

    ''' <summary>
    ''' When True, every read of Sequence passes the stored text through DNAtoRNA, and TextMap and
    ''' the regions see the converted string.
    ''' </summary>
    Public ConvertToRNA As Boolean

    ''' <summary>
    ''' Both the working and the original copies start out equal, so region lookups use MIR
    ''' positions unshifted until FoldString is changed.
    ''' </summary>
    Sub New(ByVal OS As String, ByVal OFS As String)
        Orig_FoldString = OFS
        Orig_Sequence = OS

        FoldString = OFS
        Sequence_Val = OS
    End Sub

    Public Property TrimSize() As Integer
        Get
            Return TrimSize_Val
        End Get
        Set(ByVal Value As Integer)
            TrimSize_Val = Value
            ' Zero, or a size covering the whole original fold, means no trimming, so the original
            ' fold and sequence are restored; any other value is only stored here.
            If Value = 0 Or Value >= Len(Orig_FoldString) Then
                Me.FoldString = Orig_FoldString
                Sequence_Val = Orig_Sequence
                Size_Val = Len(FoldString)
            End If
            ' Cleared in every case so the next read of Bulges rescans whatever fold string is now
            ' current.
            Bulges_Val = Nothing
        End Set
    End Property

    Public Overridable Property Sequence() As String
        Get
            If ConvertToRNA = True Then
                Return DNAtoRNA(Sequence_Val)
            Else
                Return Sequence_Val
            End If
        End Get
        Set(ByVal Value As String)
            Sequence_Val = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter measures the current FoldString rather than Size_Val, and the setter goes through
    ''' TrimSize, so assigning Size also resets the fold and clears the bulge cache.
    ''' </summary>
    Public Overridable Property Size() As Integer
        Get
            Return Len(FoldString)
        End Get
        Set(ByVal Value As Integer)
            TrimSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Bases missing at the 3' end are whatever length the current fold lacks beyond Trimmed5, e.g.
    ''' original 100, current 80, Trimmed5 15 gives 5; a negative result is clamped to 0.
    ''' </summary>
    Public Function Trimmed3() As Integer
        If Len(Orig_FoldString) - Len(Me.FoldString) - Me.Trimmed5 >= 0 Then
            Return Len(Orig_FoldString) - Len(Me.FoldString) - Me.Trimmed5
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Appends a MIR (a new empty one if none is given) and sets its ParentHP first, because
    ''' MIR.Type and MIR.Name read the parent's apex and name.
    ''' </summary>
    Public Function AddMir(Optional ByVal MirToAdd As MIR = Nothing) As MIR
        If IsNothing(MirToAdd) Then MirToAdd = New MIR
        MirToAdd.ParentHP = Me
        If IsNothing(MIRs) Then
            ReDim MIRs(0)
        Else
            ' Each add copies the array into one a slot larger, so the new item always lands at
            ' UBound.
            ReDim Preserve MIRs(UBound(MIRs) + 1)
        End If
        MIRs(UBound(MIRs)) = MirToAdd
        Return MirToAdd
    End Function

    Public Function SubRegion(ByVal RegionIndex As HP.Region) As HPSubRegion
        Dim NewSubRegion As New HPSubRegion(Me, RegionIndex)
        Return NewSubRegion
    End Function

    ''' <summary>
    ''' Last "(" of the fold, i.e. the 5' side of the terminal loop; 0 when the fold has no "(".
    ''' </summary>
    Public Function ApexOpen() As Integer
        Return InStrRev(FoldString, "(")
    End Function

    ''' <summary>
    ''' First ")" of the fold, i.e. the 3' side of the terminal loop; 0 when the fold has no ")".
    ''' </summary>
    Public Function ApexClose() As Integer
        Return InStr(FoldString, ")")
    End Function

    ''' <summary>
    ''' Midpoint of the loop, e.g. ApexOpen 30 and ApexClose 37 give 33.5.
    ''' </summary>
    Public Function ApexPos() As Double
        Return ApexOpen() + (ApexClose() - ApexOpen()) / 2
    End Function

    ''' <summary>
    ''' Int rounds down, so 33.5 becomes 33.
    ''' </summary>
    Public Function ApexPosInt() As Integer
        Return Int(ApexPos())
    End Function

    ''' <summary>
    ''' Unpaired bases inside the loop, e.g. 37 - 30 - 1 = 6.
    ''' </summary>
    Public Function ApexSize() As Integer
        Return ApexClose() - ApexOpen() - 1
    End Function

    ''' <summary>
    ''' MemberwiseClone is a shallow copy, so the clone shares the MIRs array and the MIR objects
    ''' (whose ParentHP still points at this hairpin).
    ''' </summary>
    Public Function Clone() As Hairpin
        Return Me.MemberwiseClone
    End Function

    ''' <summary>
    ''' The getter runs FindBulges with Set_Bulges True, which stores the result back through this
    ''' setter; a fold with no bulges yields Nothing, so it is rescanned on every read.
    ''' </summary>
    Public Property Bulges() As Bulge()
        Get
            If IsNothing(Bulges_Val) Then FindBulges(0, True)
            Return Me.Bulges_Val
        End Get
        Set(ByVal value As Bulge())
            Me.Bulges_Val = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed start/end range inside the parent's current fold, computed once from the apex or the
    ''' MIRs when constructed; later changes to the parent do not move it.
    ''' </summary>
    Public Class HPSubRegion
        Public StartPos As Integer
        Public EndPos As Integer
        Public Type As HP.Region
        Private ParentHP_Val As Hairpin

        Public Sub New(ByVal MyParentHP As Hairpin, ByVal MyType As HP.Region)
            ParentHP_Val = MyParentHP
            Type = MyType
            Select Case Type
                Case HP.Region.LeftArm
                    StartPos = 1
                    EndPos = ParentHP.ApexOpen
                Case HP.Region.RightArm
                    StartPos = ParentHP.ApexClose
                    EndPos = Len(ParentHP.FoldString)
                Case HP.Region.TLoop
                    StartPos = ParentHP.ApexOpen + 1
                    EndPos = ParentHP.ApexClose - 1
                ' Takes the first MIR on the wanted arm; if none matches, StartPos and EndPos stay
                ' 0 and Exists returns False.
                Case HP.Region.Mir_5p, HP.Region.Mir_3p
                    If Not IsNothing(ParentHP.MIRs) Then
                        Dim MirSearch As MIR.MirType
                        ' _5p and _3p are usable unqualified because of the MirType import at the
                        ' top of the file.
                        If Type = HP.Region.Mir_5p Then
                            MirSearch = _5p
                        ElseIf Type = HP.Region.Mir_3p Then
                            MirSearch = _3p
                        End If
                        For Each ThisMir In ParentHP.MIRs
                            If ThisMir.Type = MirSearch Then
                                ' MIR positions are in original coordinates, so once the fold has
                                ' been changed they are shifted left by Trimmed5, e.g. StartPos 25
                                ' with Trimmed5 10 becomes 15.
                                If ParentHP.Orig_FoldString <> ParentHP.FoldString Then
                                    Dim MyEnd As Integer
                                    Dim MyStart As Integer
                                    MyStart = ThisMir.StartPos - ParentHP.Trimmed5
                                    MyEnd = ThisMir.EndPos - ParentHP.Trimmed5
                                    StartPos = MyStart
                                    EndPos = MyEnd
                                    Exit For
                                Else
                                    StartPos = ThisMir.StartPos
                                    EndPos = ThisMir.EndPos
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                ' Any other region type yields an empty range.
                Case Else
                    StartPos = 0
                    EndPos = 0
            End Select
        End Sub

        Public Overridable Property ParentHP() As Hairpin
            Get
                Return ParentHP_Val
            End Get
            Set(ByVal value As Hairpin)
                ParentHP_Val = value
            End Set
        End Property

        ''' <summary>
        ''' Relies on Size returning 0 when StartPos is not positive.
        ''' </summary>
        Public Function Exists() As Boolean
            If Size() > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Function Sequence() As String
            If StartPos > 0 Then
                Return Mid(ParentHP.Sequence, StartPos, Size)
            Else
                Return Nothing
            End If
        End Function

        Public Function FoldStr() As String
            If StartPos > 0 Then
                Return Mid(ParentHP.FoldString, StartPos, Size)
            Else
                Return Nothing
            End If
        End Function

        Public Function Size() As Integer
            If StartPos > 0 Then
                Return EndPos - StartPos + 1
            Else
                ' Nothing converts to 0 for an Integer return.
                Return Nothing
            End If
        End Function
    End Class


    ''' <summary>
    ''' Walks the fold from the first "(" looking for runs of dots outside the terminal loop; each
    ''' run becomes a Bulge described by the paired positions flanking it on both arms, e.g.
    ''' "((.((...))))" gives LOpen 2 and LClose 4, so SizeL is 1. Dots before the first "(" are
    ''' never reached, and the scan stops when no "." or no ")" follows.
    ''' </summary>
    Private Function FindBulges(Optional ByVal MaxLen As Integer = 0, Optional ByVal Set_Bulges As Boolean = False) As Object
        Dim ROPEN As Integer
        Dim RCLOSE As Integer
        Dim LOPEN As Integer
        Dim LCLOSE As Integer
        Dim ROpenPos As Integer
        Dim RClosePos As Integer
        Dim Start As Integer

        Start = InStr(1, FoldString, "(")

        Dim TempNewBulge As Bulge
        Dim MyBulges() As Bulge
        Dim Stamp As String
        Dim Stamp_IsEmpty
        Do
            ROPEN = InStr(Start, FoldString, ".")
            ' A dot inside the terminal loop is not a bulge, so the search restarts from the first
            ' ")".
            If (ROPEN > ApexOpen() And ROPEN < ApexClose() = True) Then
                Start = ApexClose()
                ROPEN = InStr(Start, FoldString, ".")
            End If
            If ROPEN <> 0 Then
                ' Left-arm run: LCLOSE first becomes the last dot before the next "(", then both
                ' ends are widened by one to the paired bases around the run, and FindPartner
                ' supplies the right-arm positions for them.
                If ROPEN < ApexOpen() Then
                    LOPEN = ROPEN
                    LCLOSE = InStr(LOPEN, FoldString, "(") - 1
                    LOPEN = LOPEN - 1
                    LCLOSE = LCLOSE + 1
                    ROpenPos = FindPartner(LOPEN, FoldString)
                    RClosePos = FindPartner(LCLOSE, FoldString)
                    ' Stamp collects one text line per left-arm bulge, separated by carriage
                    ' returns, and is not returned.
                    If Stamp <> "" Then
                        Stamp = Stamp & Chr(13)
                    End If
                    Stamp = Stamp & LOPEN & "-" & LCLOSE & ":" & RClosePos & "-" & ROpenPos
                    Start = LCLOSE
                Else
                    ' Right-arm run: RClosePos is the base just before the dots and ROpenPos the
                    ' ")" just after them; no ")" after the dots (a 3' tail) ends the scan.
                    RCLOSE = ROPEN
                    ROPEN = InStr(RCLOSE, FoldString, ")") - 1
                    If ROPEN <= 0 Then
                        Exit Do
                    End If
                    RClosePos = RCLOSE - 1
                    ROpenPos = ROPEN + 1
                    ' A right-arm run whose bounds match a bulge already recorded from the left
                    ' arm is skipped, so each bulge is stored only once.
                    If Not IsNothing(MyBulges) Then
                        For Each Item In MyBulges
                            If Item.ROpen = RClosePos + Stamp_IsEmpty AndAlso Item.RClose = ROpenPos + Stamp_IsEmpty Then
                                Start = ROpenPos
                                GoTo Recorded
                            End If
                        Next
                    End If
                    ' The left-arm flanks come from FindPartner applied to the two right-arm
                    ' flanks.
                    LCLOSE = FindPartner(RClosePos, FoldString)
                    LOPEN = FindPartner(ROpenPos, FoldString)
                    Start = ROpenPos
                End If
                TempNewBulge = New Bulge
                With TempNewBulge
                    .LOpen = LOPEN
                    .LClose = LCLOSE
                    ' ROpen always gets the smaller right-arm position and RClose the larger, so
                    ' SizeR counts the dots between them.
                    .ROpen = RClosePos
                    .RClose = ROpenPos
                End With
                If IsNothing(MyBulges) Then
                    ReDim MyBulges(0)
                Else
                    ReDim Preserve MyBulges(UBound(MyBulges) + 1)
                End If
                MyBulges(UBound(MyBulges)) = TempNewBulge
            Else
                Exit Do
            End If
Recorded:
        Loop
        ' When asked, the result also goes into the cache read by the Bulges property.
        If Set_Bulges = True Then Bulges = MyBulges
        Return MyBulges
    End Function

    ''' <summary>
    ''' Holds the four flanking positions of one bulge; the sizes are the unpaired bases between
    ''' each pair of flanks.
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
        ''' Equal dot counts on both arms give "Symetric", any difference "Asymetric"; the spellings
        ''' are the values callers get.
        ''' </summary>
        Public Function BulgeType() As String
            If SizeL() = SizeR() Then
                Return "Symetric"
            Else
                Return "Asymetric"
            End If
        End Function

        ''' <summary>
        ''' Asymmetry index is the size difference times the total size, e.g. SizeL 3 and SizeR 1
        ''' give 2 * 4 = 8.
        ''' </summary>
        Public Function ASIndex() As Integer
            Return SizeDiff() * SizeT()
        End Function

        ''' <summary>
        ''' Flanks are paired positions, so the unpaired count excludes both ends, e.g. LOpen 2 and
        ''' LClose 4 give 1.
        ''' </summary>
        Public Function SizeL() As Integer
            Return LClose - LOpen - 1
        End Function

        Public Function SizeR() As Integer
            Return RClose - ROpen - 1
        End Function

        Public Function SizeT() As Integer
            Return SizeL() + SizeR()
        End Function

        Public Function SizeDiff() As Integer
            Return Math.Abs(SizeL() - SizeR())
        End Function

        Public Function ApexDist() As Single
        End Function
    End Class

    ''' <summary>
    ''' One mature miRNA placed on the parent hairpin by 1-based inclusive start and end positions.
    ''' </summary>
    Public Class MIR
        Public Enum MirType
            _5p
            _3p
            unknown
        End Enum


        Private Name_Val As String
        Private StartPos_Val As Integer
        Private EndPos_Val As Integer
        Private ParentHP_Val As Hairpin

        Public Overridable Property ParentHP() As Hairpin
            Get
                Return ParentHP_Val
            End Get
            Set(ByVal value As Hairpin)
                ParentHP_Val = value
            End Set
        End Property

        ''' <summary>
        ''' An explicit name wins; otherwise it is built from the parent name, e.g. parent "H1"
        ''' gives "H1_5p" on an arm, or "H1_mir2" for the second MIR in the parent's list when it
        ''' overlaps the loop.
        ''' </summary>
        Public Property Name() As String
            Get
                If Name_Val <> "" Then Return Name_Val
                If Type <> MirType.unknown Then
                    Dim Output5p3p = ParentHP.Name & Type.ToString
                    Return Output5p3p
                Else
                    ' Array.IndexOf gives -1 when this MIR is not in the parent's list, which
                    ' produces a "_mir0" suffix.
                    Dim TargetMir = Array.IndexOf(ParentHP.MIRs, Me)
                    Dim OutputMir = ParentHP.Name & "_mir" & TargetMir + 1
                    Return OutputMir
                End If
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

        ''' <summary>
        ''' Arm is decided against the parent's current apex: ending at or before the last "(" is
        ''' 5p, starting at or after the first ")" is 3p, anything reaching into the loop is
        ''' unknown.
        ''' </summary>
        Function Type() As MirType
            If EndPos <= ParentHP.ApexOpen Then
                Return MirType._5p
            ElseIf StartPos >= ParentHP.ApexClose Then
                Return MirType._3p
            Else
                Return MirType.unknown
            End If
        End Function

        ''' <summary>
        ''' Shallow copy, so the clone keeps the same ParentHP.
        ''' </summary>
        Public Function Clone()
            Return Me.MemberwiseClone
        End Function

        ''' <summary>
        ''' Inclusive length, e.g. 21 to 42 gives 22.
        ''' </summary>
        Public Function Size() As Integer
            Return EndPos - StartPos + 1
        End Function

    End Class

    ''' <summary>
    ''' Factory for Region ranges of ParentHP, computed from the apex and MIRs at call time;
    ''' ParentHP must be set before any method is called.
    ''' </summary>
    Public Class Regions
        Public ParentHP As Hairpin
        Public Function LeftArm() As Region
            Dim MyResult As New Region
            MyResult.ParentHP = ParentHP
            MyResult.StartPos = 1
            MyResult.EndPos = ParentHP.ApexOpen
            Return MyResult
        End Function

        Public Function RightArm() As Region
            Dim MyResult As New Region
            MyResult.ParentHP = ParentHP
            MyResult.StartPos = ParentHP.ApexClose
            MyResult.EndPos = Len(ParentHP.FoldString)
            Return MyResult
        End Function

        Public Function TLoop() As Region
            Dim MyResult As New Region
            MyResult.ParentHP = ParentHP
            MyResult.StartPos = ParentHP.ApexOpen + 1
            MyResult.EndPos = ParentHP.ApexClose - 1
            Return MyResult
        End Function

        ''' <summary>
        ''' Returns Nothing unless a 5p MIR exists and its (possibly Trimmed5-shifted) start is
        ''' positive.
        ''' </summary>
        Public Function Mir_5p() As Region
            Dim DefaultReturn As Region

            If Not IsNothing(ParentHP.MIRs) Then
                Dim MyResult As New Region
                MyResult.ParentHP = ParentHP
                For Each ThisMir In ParentHP.MIRs
                    If ThisMir.Type = MIR.MirType._5p Then
                        If ParentHP.Orig_FoldString <> ParentHP.FoldString Then
                            Dim MyEnd As Integer
                            Dim MyStart As Integer
                            MyStart = ThisMir.StartPos - ParentHP.Trimmed5
                            MyEnd = ThisMir.EndPos - ParentHP.Trimmed5
                            MyResult.StartPos = MyStart
                            MyResult.EndPos = MyEnd
                            Exit For
                        Else
                            MyResult.StartPos = ThisMir.StartPos
                            MyResult.EndPos = ThisMir.EndPos
                            Exit For
                        End If
                    End If
                Next
                ' A shift that leaves StartPos at 0 or below is treated as no region.
                If MyResult.StartPos > 0 Then
                    Return MyResult
                End If
            End If
            Return DefaultReturn
        End Function

        ''' <summary>
        ''' Same lookup as Mir_5p but for the first MIR classified as 3p.
        ''' </summary>
        Public Function Mir_3p() As Region
            Dim DefaultReturn As Region

            If Not IsNothing(ParentHP.MIRs) Then
                Dim MyResult As New Region
                MyResult.ParentHP = ParentHP
                For Each ThisMir In ParentHP.MIRs
                    If ThisMir.Type = MIR.MirType._3p Then
                        If ParentHP.Orig_FoldString <> ParentHP.FoldString Then
                            Dim MyEnd As Integer
                            Dim MyStart As Integer
                            MyStart = ThisMir.StartPos - ParentHP.Trimmed5
                            MyEnd = ThisMir.EndPos - ParentHP.Trimmed5
                            MyResult.StartPos = MyStart
                            MyResult.EndPos = MyEnd
                            Exit For
                        Else
                            MyResult.StartPos = ThisMir.StartPos
                            MyResult.EndPos = ThisMir.EndPos
                            Exit For
                        End If
                    End If
                Next
                If MyResult.StartPos > 0 Then
                    Return MyResult
                End If
            End If
            Return DefaultReturn
        End Function

        ''' <summary>
        ''' Plain range over the parent's current fold; unlike HPSubRegion it has no guard for a
        ''' zero StartPos.
        ''' </summary>
        Public Class Region
            Public ParentHP As Hairpin
            Public StartPos As Integer
            Public EndPos As Integer

            Public Function Sequence() As String
                Return Mid(ParentHP.Sequence, StartPos, Size)
            End Function

            Public Function FoldString() As String
                Return Mid(ParentHP.FoldString, StartPos, Size)
            End Function

            Public Function Size() As Integer
                Return EndPos - StartPos + 1
            End Function
        End Class
    End Class

    ''' <summary>
    ''' Each call returns a new Regions bound to this hairpin.
    ''' </summary>
    Public Function Region() As Regions
        Dim NewResult As New Regions
        NewResult.ParentHP = Me
        Return NewResult
    End Function

    ''' <summary>
    ''' Maps the region enum onto the matching Regions method; any other value returns Nothing.
    ''' </summary>
    Public Function GetRegion(ByVal HighlightRegion As HP.Region) As Hairpin.Regions.Region
        Dim RegionToHighlight As Hairpin.Regions.Region
        Select Case HighlightRegion
            Case HP.Region.LeftArm
                RegionToHighlight = Region.LeftArm
            Case HP.Region.RightArm
                RegionToHighlight = Region.RightArm
            Case HP.Region.TLoop
                RegionToHighlight = Region.TLoop
            Case HP.Region.Mir_5p
                RegionToHighlight = Region.Mir_5p
            Case HP.Region.Mir_3p
                RegionToHighlight = Region.Mir_3p
        End Select
        Return RegionToHighlight
    End Function

    ''' <summary>
    ''' Draws the hairpin with the chosen region in upper case and everything else in lower case; a
    ''' region that resolves to Nothing leaves all of it in lower case.
    ''' </summary>
    Public Function Get_TextMap(ByVal HighlightRegion As HP.Region, Optional ByVal InclPos As Boolean = True)
        Dim TempSeqCopy As String
        Dim RegionToHighlight As Regions.Region
        TempSeqCopy = LCase(Me.Sequence)
        RegionToHighlight = GetRegion(HighlightRegion)
        If Not IsNothing(RegionToHighlight) Then
            ' The Mid statement overwrites the span in place with its upper-case copy, keeping the
            ' string length unchanged.
            Mid(TempSeqCopy, RegionToHighlight.StartPos, RegionToHighlight.EndPos - RegionToHighlight.StartPos + 1) = UCase(Mid(TempSeqCopy, RegionToHighlight.StartPos, RegionToHighlight.EndPos - RegionToHighlight.StartPos + 1))
        End If
        Return TextMap(TempSeqCopy, InclPos)
    End Function

    ''' <summary>
    ''' Same highlighting for an explicit 1-based inclusive span of the sequence.
    ''' </summary>
    Public Function Get_TextMap(ByVal HighlightStart As Integer, ByVal HighlightEnd As Integer, Optional ByVal InclPos As Boolean = True)
        Dim TempSeqCopy As String
        TempSeqCopy = LCase(Me.Sequence)
        Mid(TempSeqCopy, HighlightStart, HighlightEnd - HighlightStart + 1) = UCase(Mid(TempSeqCopy, HighlightStart, HighlightEnd - HighlightStart + 1))
        Return TextMap(TempSeqCopy, InclPos)
    End Function

    ''' <summary>
    ''' Drawing without highlighting, using the sequence as Sequence returns it.
    ''' </summary>
    Public Function Get_TextMap(Optional ByVal InclPos As Boolean = True)
        Return TextMap(InclPos:=InclPos)
    End Function

    Public Function Get_TextMap(ByVal HighlightRegion As Regions, Optional ByVal InclPos As Boolean = True)
        Return ""
    End Function

    ''' <summary>
    ''' Draws the hairpin as four text rows: row 0 holds unpaired left-arm bases, rows 1 and 2 the
    ''' paired left and right bases, row 3 unpaired right-arm bases. With InclPos, number and tick
    ''' rows go above and below. The right arm is reversed so both arms are read from their outer
    ''' ends toward the loop.
    ''' </summary>
    Private Function TextMap(Optional ByVal OverrideSeqStr As String = Nothing, Optional ByVal InclPos As Boolean = True)
        Dim I As Integer
        Dim J As Integer
        Dim ApexVal As Integer
        Dim ApexOpen As Integer
        Dim ApexClose As Integer
        Dim FoldStr As String
        Dim SeqStr As String

        FoldStr = Me.FoldString
        If IsNothing(OverrideSeqStr) Then
            SeqStr = Me.Sequence
        Else
            SeqStr = OverrideSeqStr
        End If

        ' Storing the Double midpoint in an Integer rounds to nearest with ties to even, e.g. 33.5
        ' becomes 34; it lies between the apex brackets, so the searches below find the same apex
        ' as ApexOpen and ApexClose.
        ApexVal = ApexPos()
        ApexOpen = InStrRev(FoldStr, "(", ApexVal)
        ApexClose = InStr(ApexVal, FoldStr, ")")

        ' Indexes 0 to 3 give the four drawing rows, each starting as Nothing and growing by
        ' concatenation.
        Dim Result(3)
        Dim TLoop As String
        Dim RNumLine As String
        Dim LTickLine As String
        Dim RTickLine As String
        Dim FoldText As String = ""
        ' Loop bases between the apex brackets, drawn after the arms.
        TLoop = Mid(SeqStr, ApexOpen + 1, ApexClose - ApexOpen - 1)
        Dim LArmFold As String
        Dim LArmSeq As String
        Dim RArmFold As String
        Dim RArmSeq As String
        ' Each arm includes its apex bracket, so the last paired column is the closing pair of the
        ' loop.
        LArmFold = Left(FoldStr, ApexOpen)
        RArmFold = Right(FoldStr, Len(FoldStr) - ApexClose + 1)
        LArmSeq = Left(SeqStr, ApexOpen)
        RArmSeq = Right(SeqStr, Len(FoldStr) - ApexClose + 1)
        RArmFold = StrReverse(RArmFold)
        RArmSeq = StrReverse(RArmSeq)
        Do
            ' Both fronts paired (anything but "."): one column with the two bases on the middle
            ' rows, consuming one character from each arm.
            If Left(LArmFold, 1) <> "." And Left(RArmFold, 1) <> "." Then
                Result(0) &= " "
                Result(1) &= Left(LArmSeq, 1)
                Result(2) &= Left(RArmSeq, 1)
                Result(3) &= " "
                LArmFold = Right(LArmFold, Len(LArmFold) - 1)
                RArmFold = Right(RArmFold, Len(RArmFold) - 1)
                LArmSeq = Right(LArmSeq, Len(LArmSeq) - 1)
                RArmSeq = Right(RArmSeq, Len(RArmSeq) - 1)
            ElseIf Left(LArmFold, 1) = "." And Left(RArmFold, 1) = "." Then
                Result(0) &= Left(LArmSeq, 1)
                Result(1) &= " "
                Result(2) &= " "
                Result(3) &= Left(RArmSeq, 1)
                LArmFold = Right(LArmFold, Len(LArmFold) - 1)
                RArmFold = Right(RArmFold, Len(RArmFold) - 1)
                LArmSeq = Right(LArmSeq, Len(LArmSeq) - 1)
                RArmSeq = Right(RArmSeq, Len(RArmSeq) - 1)
            ElseIf Left(LArmFold, 1) = "." Then
                Result(0) &= Left(LArmSeq, 1)
                Result(1) &= " "
                Result(2) &= " "
                Result(3) &= "-"
                LArmFold = Right(LArmFold, Len(LArmFold) - 1)
                LArmSeq = Right(LArmSeq, Len(LArmSeq) - 1)
            ElseIf Left(RArmFold, 1) = "." Then
                Result(0) &= "-"
                Result(1) &= " "
                Result(2) &= " "
                Result(3) &= Left(RArmSeq, 1)
                RArmFold = Right(RArmFold, Len(RArmFold) - 1)
                RArmSeq = Right(RArmSeq, Len(RArmSeq) - 1)
            End If
            ' Stops once either arm runs out; characters left on the other arm are not drawn.
            If RArmFold = "" Or LArmFold = "" Then Exit Do
        Loop
        ' Peels the loop from both ends onto the outer rows so it wraps round the end of the
        ' drawing, e.g. "GAUAC" puts G/C, then A/A, leaving "U".
        Do
            If Len(TLoop) > 2 Then
                Result(0) &= Left(TLoop, 1)
                Result(1) &= " "
                Result(2) &= " "
                Result(3) &= Right(TLoop, 1)
                TLoop = Mid(TLoop, 2, Len(TLoop) - 2)
            Else
                Exit Do
            End If
        Loop
        ' Two remaining loop bases close the drawing on the middle rows; a single one goes on row
        ' 1 with "-" on row 2, and an empty loop adds nothing.
        If Len(TLoop) = 2 Then
            Result(0) &= ""
            Result(1) &= " " & Left(TLoop, 1)
            Result(2) &= " " & Right(TLoop, 1)
            Result(3) &= ""
        ElseIf Len(TLoop) = 1 Then
            Result(0) &= ""
            Result(1) &= " " & TLoop
            Result(2) &= " -"
            Result(3) &= ""
        End If
        Dim NumText As String
        Dim I2 As Integer
        If InclPos = True Then
            ' Row 1 ends with the rounded apex position.
            Result(1) &= ".." & Int(ApexVal)
            ' Number and tick rows start as blanks one column wider than row 0, and labels are
            ' written over them in place.
            For I = 1 To Len(Result(0)) + 1
                NumText &= " "
            Next
            RNumLine = NumText
            LTickLine = NumText
            RTickLine = NumText
            Dim Numbering As Integer = 0
            ' The right-arm counter starts one past the last position because the reversed right
            ' arm begins with the final base.
            I2 = Len(FoldStr) + 1
            For I = 1 To Len(Result(0))
                If Mid(Result(0), I, 1) <> "-" Then
                    Numbering = Numbering + 1
                    ' Left positions are counted on every column of row 0 that is not "-",
                    ' labelling position 1 and each multiple of 10 with the number and a ":" tick.
                    If Numbering = 1 Or Numbering / 10 - Int(Numbering / 10) = 0 Then
                        J = Numbering
                        Mid(NumText, I, Len(J)) = J
                        Mid(LTickLine, I, 1) = ":"
                    End If

                End If
                ' Right positions count down on every column of row 3 that is not "-", labelling
                ' multiples of 10, e.g. a 60-base fold labels column 1 with "60".
                If Mid(Result(3), I, 1) <> "-" Then
                    I2 = I2 - 1
                    If I2 / 10 - Int(I2 / 10) = 0 Then
                        J = I2
                        Mid(RNumLine, I, Len(J)) = J
                        Mid(RTickLine, I, 1) = ":"
                    End If
                End If
            Next
        End If
        ' Output order is numbers, ticks, rows 0 to 3, then right ticks and numbers, joined by
        ' vbNewLine.
        If InclPos = True Then
            FoldText = FoldText & NumText & vbNewLine
            FoldText = FoldText & LTickLine & vbNewLine
        End If
        FoldText = FoldText & Result(0)
        For I = 2 To 4
            FoldText = FoldText & vbNewLine & Result(I - 1)
        Next
        If InclPos = True Then
            FoldText = FoldText & vbNewLine & RTickLine
            FoldText = FoldText & vbNewLine & RNumLine
        End If
        Return FoldText
    End Function

End Class
