''' <summary>
''' Locates bracket pairs in a fold string and returns them as a 3-row Object array. Row 0 holds a
''' pair's 1-based start in FoldStr, row 1 its matching end, and row 2 a comma list of the column
''' indexes of pairs lying strictly inside it. Each function cuts Startpos..Endpos out of FoldStr
''' and can first narrow it past stacked pairs to the first pair whose first inner pair does not end
''' at its last inner ")". It then lists the outer pairs of that text and calls FindHPs on each to
''' append deeper ones. FindPartner gives each "(" its partner, and a zero result is treated as no
''' partner.
''' </summary>
Module AnalyzeHPs
    Public Function FindHPs(FoldStr As String, Startpos As Integer, Endpos As Integer, Optional Internal As Boolean = True, Optional SortByStartpos As Boolean = True)
        ' Function finds at first HPs and returns them in a well sorted list
        Dim MinIdx As Object
        Dim AddHP(,) As Object
        Dim N As Object
        Dim Pos As Object, PosEnd As Object, C0 As Object
        Dim HP As Integer
        Dim HP2 As Object, L As Object, T As Object, P As Object, NextHP As Object
        Dim HPEnd As Integer
        Dim NextEnd As Object
        ' Str is 1-based text of the range; every stored position adds Startpos - 1, and P - 1
        ' after narrowing, to map back into FoldStr.
        Dim Str As Object = Mid(FoldStr, Startpos, Endpos - Startpos + 1)
        P = 1
        T = Len(Str)
        Dim tmp As Object
        Dim i0 As Integer, j0 As Integer
        Dim ChangedHp(,) As Object
        If Internal Then
            ' Each pass takes the first "(" at or after P, its partner, the last ")" before
            ' that partner, and the next "(". P moves on by one character per pass until
            ' the window is set, when it moves just past that "(".
            Do
                HP = InStr(P, Str, "(")
                ' Any failed search leaves the function with no return value, so the caller gets
                ' Nothing; a lone "(..)" ends at the InStrRev test, since no ")" precedes its
                ' closing one.
                If HP = 0 Then Exit Function
                HPEnd = FindPartner(HP, Str)
                If HPEnd = 0 Then Exit Function
                ' Searching back from HPEnd - 1 finds the last ")" inside this pair, which is
                ' where its first child must end if the pair only wraps one stacked pair.
                L = InStrRev(Str, ")", HPEnd - 1)
                If L = 0 Then Exit Function
                NextHP = InStr(HP + 1, Str, "(")
                If NextHP = 0 Then Exit Function
                NextEnd = FindPartner(NextHP, Str)
                If NextEnd = 0 Then Exit Function
                ' Equal ends mean this pair is only a layer around its first child, so the search
                ' moves inward; otherwise the window becomes this pair's interior.
                If NextEnd <> L Then
                    P = HP + 1
                    T = HPEnd - 1
                    Exit Do
                End If
                P += 1
            Loop
            ' Example: for "(((..)(..)))" the first pass finds 12, 11, 2, 11 and moves on; the
            ' second finds HP 2, HPEnd 11, L 10, NextEnd 6, so P is 3, T is 10 and Str becomes
            ' "(..)(..)".
            Str = Mid(Str, P, T - P + 1)
        End If

        ' With no "(" left the If is skipped and the function falls off its end, returning
        ' Nothing.
        If InStr(1, Str, "(") <> 0 Then ' hairpin found
            Pos = 1
            Do
                Pos = InStr(Pos, Str, "(")
                If Pos = 0 Then Exit Do
                ' Jumping Pos past PosEnd lists only the outermost pairs of Str, left to right;
                ' nested pairs come from the recursive calls below.
                PosEnd = FindPartner(Pos, Str)
                N += 1
                ReDim Preserve AddHP(2, N - 1)
                ' In the example above, Pos 1 and PosEnd 4 of "(..)(..)" become 3 and 6 in
                ' FoldStr, because P - 1 adds 2.
                AddHP(0, N - 1) = Pos + (Startpos - 1) + (P - 1)
                AddHP(1, N - 1) = PosEnd + (Startpos - 1) + (P - 1)
                Pos = PosEnd + 1
            Loop
            ' The For bound is read once at the start, so only the outer pairs found above are
            ' recursed into here. The nested call uses the defaults, so it always narrows and
            ' sorts, whatever this call was given.
            For i0 = 0 To UBound(AddHP, 2)
                tmp = FindHPs(FoldStr, AddHP(0, i0), AddHP(1, i0))
                If Not IsNothing(tmp) Then
                    For j0 = 0 To UBound(tmp, 2)
                        ReDim Preserve AddHP(2, UBound(AddHP, 2) + 1)
                        AddHP(0, UBound(AddHP, 2)) = tmp(0, j0)
                        AddHP(1, UBound(AddHP, 2)) = tmp(1, j0)
                    Next
                End If
            Next
            ' Selection sort: each pass picks the smallest nonzero start below Len(FoldStr),
            ' copies that column and zeroes it so it is not picked again. Ties keep the lower
            ' index because the test is strict, and row 2 is not copied because it is rebuilt
            ' next.
            If SortByStartpos Then
                ReDim ChangedHp(2, UBound(AddHP, 2))
                For i0 = 0 To UBound(AddHP, 2)
                    C0 = Len(FoldStr)
                    For j0 = 0 To UBound(AddHP, 2)
                        HP2 = AddHP(0, j0)
                        If HP2 <> 0 And HP2 < C0 Then
                            C0 = HP2
                            MinIdx = j0
                        End If
                    Next
                    ChangedHp(0, i0) = AddHP(0, MinIdx)
                    ChangedHp(1, i0) = AddHP(1, MinIdx)
                    AddHP(0, MinIdx) = 0
                    AddHP(1, MinIdx) = 0
                Next
                AddHP = ChangedHp
                ' ReDim gives ChangedHp a new array, so AddHP keeps the sorted one.
                ReDim ChangedHp(0, 0)
            End If
            ' The lists are built after sorting so their indexes refer to the final column order;
            ' e.g. columns (2,9) and (3,5) give column 0 the list "1" and column 1 an empty
            ' string.
            For i0 = 0 To UBound(AddHP, 2)
                AddHP(2, i0) = ""
                For j0 = 0 To UBound(AddHP, 2)
                    If AddHP(0, i0) < AddHP(0, j0) And AddHP(1, i0) > AddHP(1, j0) Then
                        If AddHP(2, i0) <> "" Then AddHP(2, i0) &= ","
                        AddHP(2, i0) &= j0
                    End If
                Next
            Next
            Return AddHP
        End If
    End Function

    ''' <summary>
    ''' Works like FindHPs, but it first collects the outer pairs of the range and searches each
    ''' pair's interior before the narrowing and listing steps.
    ''' </summary>
    Public Function FindHPs2(FoldStr As String, Startpos As Integer, Endpos As Integer, Optional Internal As Boolean = True, Optional SortByStartpos As Boolean = True)
        ' Function finds at first HPs and returns them in a well sorted list
        Dim MinIdx As Object
        Dim AddHP(,) As Object
        Dim N2 As Object, N As Object, AllHP As Object
        Dim Pos As Object, PosEnd As Object, C0 As Object
        Dim HP As Integer
        Dim HP2 As Object, L As Object, T As Object, P As Object, NextHP As Object
        Dim HPEnd As Integer
        Dim NextEnd As Object, SubHPs As Object
        Dim Str As Object = Mid(FoldStr, Startpos, Endpos - Startpos + 1)
        P = 1
        T = Len(Str)
        ' Collects the outermost pairs of the range, stopping at the first "(" without a partner;
        ' row 2 starts empty.
        Do
            HP = InStr(P, Str, "(")
            If HP = 0 Then Exit Do
            HPEnd = FindPartner(HP, Str)
            If HPEnd = 0 Then Exit Do
            N += 1
            ReDim Preserve AddHP(2, N - 1)
            AddHP(0, N - 1) = HP + Startpos - 1
            AddHP(1, N - 1) = HPEnd + Startpos - 1
            AddHP(2, N - 1) = ""
            P = HPEnd + 1
        Loop
        Dim tmp As Object
        Dim i0 As Integer, j0 As Integer
        Dim ChangedHp(,) As Object
        If N > 0 Then AllHP = AddHP.Clone()
        ' Each outer pair's interior is searched like the Internal loop, and the first pair ending
        ' apart from the last inner ")" goes to FindHPs2; NextHP and NextEnd are positions within
        ' that interior text.
        For i0 = 1 To N
            P = AddHP(0, i0 - 1) + 1
            T = AddHP(1, i0 - 1) - 1
            Str = Mid(FoldStr, P, T - P + 1)
            P = 1
            Do
                HP = InStr(P, Str, "(")
                If HP = 0 Then Exit Do
                HPEnd = FindPartner(HP, Str)
                If HPEnd = 0 Then Exit Do
                L = InStrRev(Str, ")", HPEnd - 1)
                If L = 0 Then Exit Do
                NextHP = InStr(HP + 1, Str, "(")
                If NextHP = 0 Then Exit Do
                NextEnd = FindPartner(NextHP, Str)
                If NextEnd = 0 Then Exit Do
                If NextEnd <> L Then
                    SubHPs = FindHPs2(FoldStr, NextHP, NextEnd)
                    Exit Do
                Else
                    P = HP + 1
                End If
            Loop
        Next
        ' Str and P still hold what the last pass above left, so this search and the listing below
        ' work on that interior text from that position; with no outer pair they are still the
        ' full range and 1.
        If Internal Then
            Do
                HP = InStr(P, Str, "(")
                If HP = 0 Then Exit Function
                HPEnd = FindPartner(HP, Str)
                If HPEnd = 0 Then Exit Function
                L = InStrRev(Str, ")", HPEnd - 1)
                If L = 0 Then Exit Function
                NextHP = InStr(HP + 1, Str, "(")
                If NextHP = 0 Then Exit Function
                NextEnd = FindPartner(NextHP, Str)
                If NextEnd = 0 Then Exit Function
                If NextEnd <> L Then
                    P = HP + 1
                    T = HPEnd - 1
                    Exit Do
                End If
                P += 1
            Loop
            Str = Mid(Str, P, T - P + 1)
        End If

        If InStr(1, Str, "(") <> 0 Then ' hairpin found
            Pos = 1
            Do
                Pos = InStr(Pos, Str, "(")
                If Pos = 0 Then Exit Do
                PosEnd = FindPartner(Pos, Str)
                ' N2 counts from zero again, so the first ReDim Preserve cuts AddHP to one column
                ' and these entries overwrite the outer pairs stored earlier.
                N2 += 1
                ReDim Preserve AddHP(2, N2 - 1)
                AddHP(0, N2 - 1) = Pos + (Startpos - 1) + (P - 1)
                AddHP(1, N2 - 1) = PosEnd + (Startpos - 1) + (P - 1)
                Pos = PosEnd + 1
            Loop
            For i0 = 0 To UBound(AddHP, 2)
                ' From here the recursion goes to FindHPs, not FindHPs2.
                tmp = FindHPs(FoldStr, AddHP(0, i0), AddHP(1, i0))
                If Not IsNothing(tmp) Then
                    For j0 = 0 To UBound(tmp, 2)
                        ReDim Preserve AddHP(2, UBound(AddHP, 2) + 1)
                        AddHP(0, UBound(AddHP, 2)) = tmp(0, j0)
                        AddHP(1, UBound(AddHP, 2)) = tmp(1, j0)
                    Next
                End If
            Next
            ' Same selection sort and nesting lists as in FindHPs.
            If SortByStartpos Then
                ReDim ChangedHp(2, UBound(AddHP, 2))
                For i0 = 0 To UBound(AddHP, 2)
                    C0 = Len(FoldStr)
                    For j0 = 0 To UBound(AddHP, 2)
                        HP2 = AddHP(0, j0)
                        If HP2 <> 0 And HP2 < C0 Then
                            C0 = HP2
                            MinIdx = j0
                        End If
                    Next
                    ChangedHp(0, i0) = AddHP(0, MinIdx)
                    ChangedHp(1, i0) = AddHP(1, MinIdx)
                    AddHP(0, MinIdx) = 0
                    AddHP(1, MinIdx) = 0
                Next
                AddHP = ChangedHp
                ReDim ChangedHp(0, 0)
            End If
            For i0 = 0 To UBound(AddHP, 2)
                AddHP(2, i0) = ""
                For j0 = 0 To UBound(AddHP, 2)
                    If AddHP(0, i0) < AddHP(0, j0) And AddHP(1, i0) > AddHP(1, j0) Then
                        If AddHP(2, i0) <> "" Then AddHP(2, i0) &= ","
                        AddHP(2, i0) &= j0
                    End If
                Next
            Next
            Return AddHP
        End If
    End Function

    ''' <summary>
    ''' Lists pairs without sorting: the outer pairs come in the order found, then each one's nested
    ''' pairs are appended. Internal defaults to off here.
    ''' </summary>
    Public Function FindHps3(FoldStr As String, Startpos As Integer, Endpos As Integer, Optional Internal As Boolean = False, Optional SortByStartpos As Boolean = False)
        ' Function finds at first HPs and returns them in a list
        Dim N As Object
        Dim PosEnd As Object, Pos As Object
        Dim HP As Integer
        Dim L As Object
        ' The placeholder column (0, 0, "") is set as the return value first, so every early exit
        ' and the no-"(" case return it instead of Nothing.
        Dim AddHP(2, 0) As Object
        AddHP(0, 0) = 0
        AddHP(1, 0) = 0
        AddHP(2, 0) = ""
        FindHps3 = AddHP
        Dim T As Object, P As Object, NextHP As Object
        Dim HPEnd As Integer
        Dim NextEnd As Object
        Dim Str As Object = Mid(FoldStr, Startpos, Endpos - Startpos + 1)
        P = 1
        T = Len(Str)
        If Internal Then
            Do
                HP = InStr(P, Str, "(")
                If HP = 0 Then Exit Function
                HPEnd = FindPartner(HP, Str)
                If HPEnd = 0 Then Exit Function
                L = InStrRev(Str, ")", HPEnd - 1)
                If L = 0 Then Exit Function
                NextHP = InStr(HP + 1, Str, "(")
                If NextHP = 0 Then Exit Function
                NextEnd = FindPartner(NextHP, Str)
                If NextEnd = 0 Then Exit Function
                If NextEnd <> L Then
                    P = HP + 1
                    T = HPEnd - 1
                    Exit Do
                End If
                P += 1
            Loop
            Str = Mid(Str, P, T - P + 1)
        End If

        If InStr(1, Str, "(") <> 0 Then ' hairpin found
            Pos = 1
            Do
                Pos = InStr(Pos, Str, "(")
                If Pos = 0 Then Exit Do
                PosEnd = FindPartner(Pos, Str)
                N += 1
                ' With N at 1 this keeps the single placeholder column and overwrites it.
                ReDim Preserve AddHP(2, N - 1)
                AddHP(0, N - 1) = Pos + (Startpos - 1) + (P - 1)
                AddHP(1, N - 1) = PosEnd + (Startpos - 1) + (P - 1)
                Pos = PosEnd + 1
            Loop
            Dim tmp As Object
            Dim i0 As Integer, j0 As Integer
            For i0 = 0 To UBound(AddHP, 2)
                ' FindHPs runs with its defaults, so each subtree comes back narrowed and sorted
                ' even though this list stays unsorted.
                tmp = FindHPs(FoldStr, AddHP(0, i0), AddHP(1, i0))
                If Not IsNothing(tmp) Then
                    ' Skips a result that is Nothing or whose first start is 0, the placeholder
                    ' form.
                    If tmp(0, 0) <> 0 Then
                        For j0 = 0 To UBound(tmp, 2)
                            ReDim Preserve AddHP(2, UBound(AddHP, 2) + 1)
                            AddHP(0, UBound(AddHP, 2)) = tmp(0, j0)
                            AddHP(1, UBound(AddHP, 2)) = tmp(1, j0)
                        Next
                    End If
                End If
            Next
            ' Indexes in the nesting lists refer to the unsorted order built above.
            For i0 = 0 To UBound(AddHP, 2)
                AddHP(2, i0) = ""
                For j0 = 0 To UBound(AddHP, 2)
                    If AddHP(0, i0) < AddHP(0, j0) And AddHP(1, i0) > AddHP(1, j0) Then
                        If AddHP(2, i0) <> "" Then AddHP(2, i0) &= ","
                        AddHP(2, i0) &= j0
                    End If
                Next
            Next
            Return AddHP
        End If
    End Function
End Module
