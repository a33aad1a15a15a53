''' <summary>
''' Finds pairs of '(' and the ')' that FindPartner gives for it inside a range of a bracket fold
''' string. The result is a 3-row Object array. Row 0 holds the opening position and row 1 the
''' partner position, both in FoldStr coordinates. Row 2 holds a comma-separated list of the columns
''' whose pair lies strictly inside that column's pair. Each function records the top-level pairs of
''' its range, then calls FindHPs on every recorded pair to append the pairs beneath it; FindPartner
''' returning 0 ends any search.
''' </summary>
Module AnalyzeHPs

    ''' <summary>
    ''' The return type is undeclared, so it is Object, and every Exit Function before the final
    ''' assignment returns Nothing. That covers a range without '(' and an Internal search that
    ''' finds no branching pair.
    ''' </summary>
    Function FindHPs(ByVal FoldStr As String, ByVal Startpos As Integer, ByVal Endpos As Integer, Optional ByVal Internal As Boolean = True, Optional ByVal SortByStartpos As Boolean = True)

        Dim StartP, EndP, auxCount, i, aux, StartPrev, FoldStrCropped, FoldStrLen, auxy As Object
        Dim Bracket As Integer
        Dim auxstr, OUTPUT(,) As Object
        Dim FBs As Object

        'geht wieder von langem Array zuerst der Länge nach und alle

        FoldStrCropped = Mid(FoldStr, Startpos, Endpos - Startpos + 1)
        StartP = 1
        EndP = Len(FoldStrCropped)

        If Internal Then

            ' auxstr is the last ')' before the outer partner, and partner is where the next '('
            ' closes. If they are equal, the stem just continues and the search moves on one
            ' place. If not, the interior holds more than that pair and becomes the new range. If
            ' FindPartner pairs 1-10, 2-9, 3-5 and 6-8, then at 1, 9 = 9 and the search goes on;
            ' at 2, 5 <> 8, so StartP becomes 3 and EndP 8.
            Do
                Bracket = InStr(CInt(StartP), FoldStrCropped, "(")

                If Bracket = 0 Then Exit Function

                Dim inner As Integer = FindPartner(Bracket, FoldStrCropped)
                If inner = 0 Then Exit Function
                auxstr = InStrRev(FoldStrCropped, ")", inner - 1)
                If auxstr = 0 Then Exit Function

                Dim NextBracket As Object = InStr(Bracket + 1, FoldStrCropped, "(")
                If NextBracket = 0 Then Exit Function

                Dim partner = FindPartner(NextBracket, FoldStrCropped)
                If partner = 0 Then Exit Function

                If partner <> auxstr Then

                    StartP = Bracket + 1
                    EndP = inner - 1
                    Exit Do
                Else
                    StartP = StartP + 1
                End If

            Loop

            ' StartP stays as the offset of this inner crop, which is why positions below add
            ' StartP - 1 as well as Startpos - 1.
            FoldStrCropped = Mid(FoldStrCropped, CInt(StartP), EndP - StartP + 1)
        End If

        ' Passing this check guarantees that the loop below allocates OUTPUT at least once.
        If InStr(1, FoldStrCropped, "(") = 0 Then Exit Function

        i = 1
        ' Takes only top-level pairs by jumping past each partner; auxCount starts as Nothing,
        ' which late binding treats as 0. In the example above, crop position 1 maps to 1 + 0 + 2
        ' = 3 in FoldStr.
        Do
            i = InStr(CInt(i), FoldStrCropped, "(")
            If i = 0 Then Exit Do
            StartPrev = FindPartner(i, FoldStrCropped)
            auxCount = auxCount + 1
            ReDim Preserve OUTPUT(2, auxCount - 1)
            OUTPUT(0, auxCount - 1) = (i + (Startpos - 1)) + (StartP - 1)
            OUTPUT(1, auxCount - 1) = (StartPrev + (Startpos - 1)) + (StartP - 1)
            i = StartPrev + 1
        Loop

        ' The For bound is read once, so columns appended here are not revisited; each recursive
        ' call, with Internal at its default True, handles deeper levels.
        For x = 0 To UBound(OUTPUT, 2)

            FBs = FindHPs(FoldStr, OUTPUT(0, x), OUTPUT(1, x))

            If IsNothing(FBs) = False Then
                For y = 0 To UBound(FBs, 2)


                    ReDim Preserve OUTPUT(2, UBound(OUTPUT, 2) + 1)
                    OUTPUT(0, UBound(OUTPUT, 2)) = FBs(0, y)
                    OUTPUT(1, UBound(OUTPUT, 2)) = FBs(1, y)

                Next
            End If

        Next

        'OUTPUT SORTED BY STARTPOS
        If SortByStartpos Then
            ' Selection sort: each pass copies the column with the smallest nonzero start and
            ' zeroes it so later passes skip it. Row 2 is rebuilt below, so it is not copied.
            Dim TempOUTPUT(2, UBound(OUTPUT, 2)) As Object
            For x = 0 To UBound(OUTPUT, 2)


                FoldStrLen = Len(FoldStr)
                For y = 0 To UBound(OUTPUT, 2)
                    aux = OUTPUT(0, y)

                    If aux <> 0 And aux < FoldStrLen Then
                        FoldStrLen = aux
                        auxy = y
                    End If

                Next
                TempOUTPUT(0, x) = OUTPUT(0, auxy)
                TempOUTPUT(1, x) = OUTPUT(1, auxy)
                OUTPUT(0, auxy) = 0
                OUTPUT(1, auxy) = 0
            Next
            OUTPUT = TempOUTPUT
            ' OUTPUT already refers to the sorted array, and ReDim gives TempOUTPUT a new one, so
            ' OUTPUT keeps its contents.
            ReDim TempOUTPUT(0, 0)
        End If

        ' For pairs (1,8), (2,4) and (5,7) in columns 0 to 2, column 0 gets '1,2' and the others
        ' stay empty. The indices follow the column order after sorting.
        For x = 0 To UBound(OUTPUT, 2)

            OUTPUT(2, x) = ""

            For y = 0 To UBound(OUTPUT, 2)

                If OUTPUT(0, x) < OUTPUT(0, y) And OUTPUT(1, x) > OUTPUT(1, y) Then

                    If OUTPUT(2, x) <> "" Then
                        OUTPUT(2, x) = OUTPUT(2, x) & ","
                    End If


                    OUTPUT(2, x) = OUTPUT(2, x) & y

                End If

            Next
        Next


        FindHPs = OUTPUT
    End Function

    ''' <summary>
    ''' Uses the same result layout as FindHPs, but first walks every top-level pair of the range
    ''' and recurses into interiors that branch. The Internal crop and the final collection then
    ''' continue from the string and StartP that the walk left.
    ''' </summary>
    Function FindHPs2(ByVal FoldStr As String, ByVal Startpos As Integer, ByVal Endpos As Integer, Optional ByVal Internal As Boolean = True, Optional ByVal SortByStartpos As Boolean = True) As Object

        Dim StartP, EndP, auxCount, auxCount2, i, aux, StartPrev, FoldStrCropped, FoldStrLen, auxy As Object
        Dim Bracket As Integer
        Dim auxstr, OUTPUT(,), AUXOUTPUT As Object

        FoldStrCropped = Mid(FoldStr, Startpos, Endpos - Startpos + 1)
        StartP = 1
        EndP = Len(FoldStrCropped)

        'alles schon geschachtelten Hairpinstamms auslesen und an Array OUTPUT dranhängen

        'FOR THOSE WHICH LIE BEFORE A JUNCTION 
        'attention junctions overlapping

        Do
            ' These positions are relative to the crop, not offset by Startpos.
            Bracket = InStr(CInt(StartP), FoldStrCropped, "(")


            If Bracket = 0 Then Exit Do

            Dim inner As Integer = FindPartner(Bracket, FoldStrCropped)
            If inner = 0 Then Exit Do
            auxCount = auxCount + 1
            ReDim Preserve OUTPUT(2, auxCount - 1)
            OUTPUT(0, auxCount - 1) = Bracket
            OUTPUT(1, auxCount - 1) = inner
            OUTPUT(2, auxCount - 1) = ""
            StartP = inner + 1
        Loop

        If auxCount > 0 Then
            AUXOUTPUT = OUTPUT.Clone()
        End If

        'This loop gets all hairpins that lie before a round junction, but junctions may overlap 
        'And hairpins may lie in each other

        For x = 1 To auxCount


            ' Adding Startpos - 1 in the Mid call maps the pair's interior back onto FoldStr; the
            ' search then restarts at its own position 1.
            StartP = OUTPUT(0, x - 1) + 1
            EndP = OUTPUT(1, x - 1) - 1

            FoldStrCropped = Mid(FoldStr, CInt(StartP) + Startpos - 1, EndP - StartP + 1)
            StartP = 1

            Do
                Bracket = InStr(CInt(StartP), FoldStrCropped, "(")


                If Bracket = 0 Then Exit Do

                Dim inner As Integer = FindPartner(Bracket, FoldStrCropped)
                If inner = 0 Then Exit Do
                auxstr = InStrRev(FoldStrCropped, ")", inner - 1)
                If auxstr = 0 Then Exit Do


                'look if mismatchloop or junction
                Dim NextBracket As Object = InStr(Bracket + 1, FoldStrCropped, "(")
                If NextBracket = 0 Then Exit Do

                Dim partner = FindPartner(NextBracket, FoldStrCropped)
                If partner = 0 Then Exit Do

                ' On a branch, recurses on the range NextBracket to partner and resumes after that
                ' partner; on a plain stem, steps just past the current '('.
                If partner <> auxstr Then

                    Dim FBs = FindHPs2(FoldStr, NextBracket, partner)
                    If IsNothing(FBs) = False Then
                    End If
                    StartP = partner + 1

                Else
                    StartP = Bracket + 1
                End If

            Loop


        Next

        'so we have all possible hairpins
        'now we have to crop the ends, that is get the first junction after the last hairpin!

        If Internal Then
            ' StartP and FoldStrCropped are not reset, so this search starts from the last
            ' interior the earlier loops examined.
            Do
                Bracket = InStr(CInt(StartP), FoldStrCropped, "(")

                If Bracket = 0 Then Exit Function

                Dim inner As Integer = FindPartner(Bracket, FoldStrCropped)
                If inner = 0 Then Exit Function
                auxstr = InStrRev(FoldStrCropped, ")", inner - 1)
                If auxstr = 0 Then Exit Function

                Dim NextBracket As Object = InStr(Bracket + 1, FoldStrCropped, "(")
                If NextBracket = 0 Then Exit Function

                Dim partner = FindPartner(NextBracket, FoldStrCropped)
                If partner = 0 Then Exit Function

                If partner <> auxstr Then

                    StartP = Bracket + 1
                    EndP = inner - 1
                    Exit Do
                Else
                    StartP = StartP + 1
                End If

            Loop

            FoldStrCropped = Mid(FoldStrCropped, CInt(StartP), EndP - StartP + 1)
        End If

        If InStr(1, FoldStrCropped, "(") = 0 Then

            Exit Function

        End If

        'then get all the remaining Hairpins
        i = 1
        Do
            i = InStr(CInt(i), FoldStrCropped, "(")
            If i = 0 Then Exit Do
            StartPrev = FindPartner(i, FoldStrCropped)
            ' auxCount2 starts at zero, so these pairs are written from column 0, and ReDim
            ' Preserve resizes OUTPUT to the new count, replacing the first-pass columns;
            ' AUXOUTPUT still holds them.
            auxCount2 = auxCount2 + 1
            ReDim Preserve OUTPUT(2, auxCount2 - 1)
            OUTPUT(0, auxCount2 - 1) = (i + (Startpos - 1)) + (StartP - 1)
            OUTPUT(1, auxCount2 - 1) = (StartPrev + (Startpos - 1)) + (StartP - 1)
            i = StartPrev + 1
        Loop

        'jetzt alle Hairpins die abhängig sind
        ' grob gesprochen: If hairpin b lies in hairpin a, then the start of a is smaller than the start of b
        ' and the end of a is bigger than the end of b


        For x = 0 To UBound(OUTPUT, 2)

            ' Expansion goes through FindHPs, not FindHPs2, and only the columns present when the
            ' loop began are visited.
            Dim FBs = FindHPs(FoldStr, OUTPUT(0, x), OUTPUT(1, x))

            If IsNothing(FBs) = False Then
                For y = 0 To UBound(FBs, 2)

                    ReDim Preserve OUTPUT(2, UBound(OUTPUT, 2) + 1)
                    OUTPUT(0, UBound(OUTPUT, 2)) = FBs(0, y)
                    OUTPUT(1, UBound(OUTPUT, 2)) = FBs(1, y)

                Next
            End If

        Next

        'OUTPUT SORTED BY STARTPOS
        If SortByStartpos Then
            Dim TempOUTPUT(2, UBound(OUTPUT, 2)) As Object
            For x = 0 To UBound(OUTPUT, 2)


                FoldStrLen = Len(FoldStr)
                For y = 0 To UBound(OUTPUT, 2)
                    aux = OUTPUT(0, y)

                    If aux <> 0 And aux < FoldStrLen Then
                        FoldStrLen = aux
                        auxy = y
                    End If

                Next
                TempOUTPUT(0, x) = OUTPUT(0, auxy)
                TempOUTPUT(1, x) = OUTPUT(1, auxy)
                OUTPUT(0, auxy) = 0
                OUTPUT(1, auxy) = 0
            Next
            OUTPUT = TempOUTPUT
            ReDim TempOUTPUT(0, 0)
        End If

        For x = 0 To UBound(OUTPUT, 2)

            OUTPUT(2, x) = ""

            For y = 0 To UBound(OUTPUT, 2)

                If OUTPUT(0, x) < OUTPUT(0, y) And OUTPUT(1, x) > OUTPUT(1, y) Then

                    If OUTPUT(2, x) <> "" Then
                        OUTPUT(2, x) = OUTPUT(2, x) & ","
                    End If


                    OUTPUT(2, x) = OUTPUT(2, x) & y

                End If

            Next
        Next


        FindHPs2 = OUTPUT
    End Function

    ''' <summary>
    ''' Unlike the other two, Internal defaults to False, and no sorting happens, so row 2 indices
    ''' follow collection order.
    ''' </summary>
    Function FindHps3(ByVal FoldStr As String, ByVal Startpos As Integer, ByVal Endpos As Integer, Optional ByVal Internal As Boolean = False, Optional ByVal SortByStartpos As Boolean = False) As Object
        'this function needs the foldstr and the start- and enposition and gets all stempairs
        'I use this function in the BuildFoldstring.vb data exchange module to get the location for sequences
        '(from the current and the reference foldstring). The foldstring is cropped to this domain.

        'if internal = true the search starts within the internal loop. Default value is false

        Dim StartP, EndP, auxCount, i, StartPrev, FoldStrCropped As Object
        Dim Bracket As Integer
        Dim auxstr, OUTPUT(,) As Object

        ' Assigning this placeholder first makes every Exit Function return one column of 0, 0 and
        ' '' instead of Nothing. The first ReDim Preserve at count 1 keeps that size and
        ' overwrites it.
        OUTPUT = New Object(2, 0) {}
        OUTPUT(0, 0) = 0
        OUTPUT(1, 0) = 0
        OUTPUT(2, 0) = ""
        FindHps3 = OUTPUT

        FoldStrCropped = Mid(FoldStr, Startpos, Endpos - Startpos + 1)
        StartP = 1
        EndP = Len(FoldStrCropped)

        If Internal Then
            Do
                Bracket = InStr(CInt(StartP), FoldStrCropped, "(")
                If Bracket = 0 Then Exit Function
                Dim inner As Integer = FindPartner(Bracket, FoldStrCropped)
                If inner = 0 Then Exit Function
                auxstr = InStrRev(FoldStrCropped, ")", inner - 1)
                If auxstr = 0 Then Exit Function

                Dim NextBracket As Object = InStr(Bracket + 1, FoldStrCropped, "(")
                If NextBracket = 0 Then Exit Function
                Dim partner = FindPartner(NextBracket, FoldStrCropped)

                If partner = 0 Then Exit Function

                If partner <> auxstr Then

                    StartP = Bracket + 1
                    EndP = inner - 1
                    Exit Do
                Else
                    StartP = StartP + 1
                End If

            Loop

            FoldStrCropped = Mid(FoldStrCropped, CInt(StartP), EndP - StartP + 1)
        End If

        If InStr(1, FoldStrCropped, "(") = 0 Then Exit Function

        i = 1
        Do
            i = InStr(CInt(i), FoldStrCropped, "(")
            If i = 0 Then Exit Do
            StartPrev = FindPartner(i, FoldStrCropped)
            auxCount = auxCount + 1
            ReDim Preserve OUTPUT(2, auxCount - 1)
            OUTPUT(0, auxCount - 1) = (i + (Startpos - 1)) + (StartP - 1)
            OUTPUT(1, auxCount - 1) = (StartPrev + (Startpos - 1)) + (StartP - 1)
            i = StartPrev + 1

        Loop

        For x = 0 To UBound(OUTPUT, 2)
            Dim FBs = FindHPs(FoldStr, OUTPUT(0, x), OUTPUT(1, x))


            ' AndAlso keeps FBs(0, 0) from being read when FBs is Nothing; a result whose first
            ' start is 0 is also skipped.
            If IsNothing(FBs) = False AndAlso FBs(0, 0) <> 0 Then

                For y = 0 To UBound(FBs, 2)

                    ReDim Preserve OUTPUT(2, UBound(OUTPUT, 2) + 1)
                    OUTPUT(0, UBound(OUTPUT, 2)) = FBs(0, y)
                    OUTPUT(1, UBound(OUTPUT, 2)) = FBs(1, y)

                Next
            End If

        Next

        ' Builds the nesting lists over every column, including the appended ones.
        For x = 0 To UBound(OUTPUT, 2)

            OUTPUT(2, x) = ""

            For y = 0 To UBound(OUTPUT, 2)

                If OUTPUT(0, x) < OUTPUT(0, y) And OUTPUT(1, x) > OUTPUT(1, y) Then

                    If OUTPUT(2, x) <> "" Then
                        OUTPUT(2, x) = OUTPUT(2, x) & ","
                    End If

                    OUTPUT(2, x) = OUTPUT(2, x) & y

                End If

            Next
        Next

        FindHps3 = OUTPUT
    End Function

End Module
