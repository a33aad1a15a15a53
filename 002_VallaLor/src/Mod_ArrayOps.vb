''' <summary>
''' Helpers that remove, insert and swap elements in Object arrays, turn strings into integer sort
''' keys, sort arrays and build tie-aware rank tables. Arr_Sort and Arr_Rank take their keys the
''' same way: each element itself, one field of each element split on DelimStr, or one row or column
''' of a two-dimensional array picked by SortCat and EnumColumn. Both pass the keys through
''' Arr_StngToIntArr when SortNum is set, so numbers compare as numbers and not as text.
''' Arr_GetRanks and Arr_Rank only group adjacent equal values, so their input is meant to be in
''' sorted order already, for example the output of Arr_Sort. Most functions catch exceptions and
''' return Nothing or the input unchanged instead of throwing, so callers must check what comes
''' back.
''' </summary>
Module Mod_ArrayOps
    ''' <summary>
    ''' Puts the shortened array back through the ByRef argument. The function's own return value is
    ''' Nothing.
    ''' </summary>
    Function Arr_RemoveItems1(ByRef InpArr As Array, ByVal RemIndStart As Integer, Optional ByVal RemIndCount As Integer = 1)
        Dim RemIndEnd As Object = RemIndStart + RemIndCount - 1
        Dim RelocStart As Object = RemIndStart
        ' Counts the elements after the removed block. For UBound 5, start 2 and count 2 this is
        ' 5-2-2+1 = 2, which means elements 4 and 5.
        Dim RelocCount As Object = UBound(InpArr) - RemIndCount - RemIndStart + 1
        Dim RelocEnd As Object = RelocStart + RelocCount
        Dim NewSize As Object = UBound(InpArr) - RemIndCount + 1

        Try
            If InpArr.Rank = 1 Then
                ' A negative start returns before anything is copied, so the caller's array keeps
                ' its old contents.
                If RelocStart < 0 Then Return Nothing

                ' The new array is one count shorter per removed item. In the example above it has
                ' length 4 (indices 0 to 3).
                Dim TmpArr(UBound(InpArr) - RemIndCount + 1 - 1)

                ' Copies the untouched prefix, indices 0 to RemIndStart-1.
                If RelocStart > 0 Then Array.Copy(InpArr, 0, TmpArr, 0, RelocStart)

                ' Moves the tail to start at RemIndStart, which closes the gap left by the removed
                ' block.
                If RelocCount > 0 Then Array.Copy(InpArr, RemIndEnd + 1, TmpArr, RelocStart, RelocCount)

                ' Rebinds the caller's variable to the new array. Other references to the old
                ' array still see it unchanged.
                InpArr = TmpArr

            ElseIf InpArr.Rank = 2 Then

            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Works the same way as Arr_RemoveItems1 but returns the new array and leaves the input alone.
    ''' </summary>
    Function Arr_RemoveItems(ByVal InpArr As Array, ByVal RemIndStart As Integer, Optional ByVal RemIndCount As Integer = 1)
        Dim RemIndEnd As Object = RemIndStart + RemIndCount - 1
        Dim RelocStart As Object = RemIndStart
        Dim RelocCount As Object = UBound(InpArr) - RemIndCount - RemIndStart + 1
        Dim RelocEnd As Object = RelocStart + RelocCount
        Dim NewSize As Object = UBound(InpArr) - RemIndCount + 1

        Try
            If InpArr.Rank = 1 Then
                If RelocStart < 0 Then Return Nothing

                Dim TmpArr(UBound(InpArr) - RemIndCount + 1 - 1)

                If RelocStart > 0 Then Array.Copy(InpArr, 0, TmpArr, 0, RelocStart)

                If RelocCount > 0 Then Array.Copy(InpArr, RemIndEnd + 1, TmpArr, RelocStart, RelocCount)

                Return TmpArr

            ElseIf InpArr.Rank = 2 Then

            End If
        Catch ex As Exception
            ' On any failure, such as a count that runs past the end, the input itself comes back.
            Return InpArr
        End Try
    End Function

    ''' <summary>
    ''' ReDim Preserve allocates a new array, so the caller's array is not changed and only the
    ''' returned one holds the insertion.
    ''' </summary>
    Function Arr_InsertItem(ByVal InpArr As Object(), ByVal InsElement As Object, ByVal InsIndex As Object)
        ReDim Preserve InpArr(UBound(InpArr) + 1)
        ' Shifts elements one place right, from the end down to InsIndex+1. For {a,b,c} with index
        ' 1, slot 3 gets c and slot 2 gets b. Then slot 1 gets the new item, giving {a,x,b,c}. An
        ' index equal to the old length skips the loop and appends.
        For i = UBound(InpArr) To CInt(InsIndex + 1) Step -1
            InpArr.SetValue(InpArr(i - 1), i)
        Next i

        InpArr(InsIndex) = InsElement
        Return InpArr
    End Function

    ''' <summary>
    ''' The array is a reference, so the swap changes the caller's array in place even though it is
    ''' passed ByVal. A two-dimensional array comes back untouched.
    ''' </summary>
    Function Arr_SwapItems(ByVal InpArr As Array, ByVal ItemInd1 As Integer, ByVal ItemInd2 As Integer)
        Try
            If InpArr.Rank = 1 Then
                Dim Tmp1 As Object = InpArr(ItemInd1)
                Dim Tmp2 As Object = InpArr(ItemInd2)

                InpArr(ItemInd1) = Tmp2
                InpArr(ItemInd2) = Tmp1

                Return InpArr
            ElseIf InpArr.Rank = 2 Then
                Return InpArr
            End If
        Catch ex As Exception
            Return InpArr
        End Try
    End Function

    Function Arr_StngToIntArr(ByVal InpStrArr() As Object)
        ' An Object array holding Integers, so the sort routines can take it as their key array.
        Dim TmpIntArr(UBound(InpStrArr)) As Object
        Try
            For i As Integer = 0 To UBound(InpStrArr)
                ' Val reads only the leading numeric part, so "12abc" gives 12 and "abc" gives 0.
                ' CInt then rounds to the nearest even number on halves. A value outside the
                ' Integer range throws, and the function returns Nothing.
                TmpIntArr(i) = CInt(Val(InpStrArr(i)))
            Next
            Return TmpIntArr
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A one-dimensional array is sorted in place and returned. A two-dimensional array is copied
    ''' into a new reordered array.
    ''' </summary>
    Function Arr_Sort(ByVal InpArr As Object, Optional ByVal Descend As Object = False, Optional ByVal SortNum As Object = False, Optional ByVal SortCat As Object = Nothing, Optional ByVal EnumColumn As Object = Nothing, Optional ByVal DelimStr As Object = Nothing, Optional ByVal SortRangeStart As Object = Nothing, Optional ByVal SortRangeLen As Object = Nothing)
        Dim InpRank As Integer = InpArr.Rank
        Dim TmpSortArr() As Object
        Dim TmpArr(,) As Object

        Try
            If InpArr.Rank = 1 Then

                ReDim TmpSortArr(UBound(InpArr))

                ' Both DelimStr and SortCat are needed to sort by a field. Without them each
                ' element is its own key.
                If IsNothing(DelimStr) Or IsNothing(SortCat) Then
                    For i As Integer = 0 To UBound(InpArr)
                        TmpSortArr(i) = InpArr(i)
                    Next
                ElseIf Not (IsNothing(DelimStr)) AndAlso Not (IsNothing(SortCat)) Then
                    For i As Integer = 0 To UBound(InpArr)
                        ' Example: with ";" and SortCat 1, "b;3" gets the key "3".
                        TmpSortArr(i) = Split(InpArr(i), CStr(DelimStr))(SortCat)
                    Next
                Else
                    Return Nothing
                End If

                ' Without this step, string keys "10","2","3" sort as text into that order. As
                ' integers they sort as 2,3,10.
                If CBool(SortNum) Then
                    TmpSortArr = Arr_StngToIntArr(TmpSortArr)
                End If

                If IsNothing(SortRangeStart) Then SortRangeStart = 0
                If IsNothing(SortRangeLen) Then SortRangeLen = TmpSortArr.Length - SortRangeStart

                ' Sorts the keys and reorders InpArr the same way, only within the given range.
                Array.Sort(TmpSortArr, InpArr, SortRangeStart, SortRangeLen)

                If CBool(Descend) Then
                    ' Reverses the whole array, including any part outside the sort range.
                    Array.Reverse(InpArr)
                End If

                Arr_Sort = InpArr

            ElseIf InpArr.Rank = 2 Then

                If Not (IsNothing(SortCat)) Then
                    ' With EnumColumn 2, entries run along dimension 2 and SortCat picks the index
                    ' in dimension 1 that holds the keys. With EnumColumn 1 the roles are swapped.
                    If IsNothing(EnumColumn) Then EnumColumn = 2

                    Dim EnumArr(UBound(InpArr, EnumColumn)) As Object
                    ReDim TmpSortArr(UBound(InpArr, EnumColumn))

                    ReDim TmpArr(UBound(InpArr, 1), UBound(InpArr, 2))

                    For i As Integer = 0 To UBound(InpArr, EnumColumn)
                        ' EnumArr records original positions, so sorting it with the keys gives
                        ' the new order of the slices.
                        EnumArr(i) = i

                        If EnumColumn = 1 Then
                            TmpSortArr(i) = InpArr(i, SortCat)
                        ElseIf EnumColumn = 2 Then
                            TmpSortArr(i) = InpArr(SortCat, i)
                        End If
                    Next

                    If CBool(SortNum) Then
                        TmpSortArr = Arr_StngToIntArr(TmpSortArr)
                    End If

                    If IsNothing(SortRangeStart) Then SortRangeStart = 0
                    If IsNothing(SortRangeLen) Then SortRangeLen = TmpSortArr.Length - SortRangeStart

                    ' Example: key row {5,1,3} leaves EnumArr as {1,2,0}. Output slice 0 is then
                    ' input slice 1.
                    Array.Sort(TmpSortArr, EnumArr, SortRangeStart, SortRangeLen)

                    If CBool(Descend) Then
                        Array.Reverse(EnumArr)
                    End If

                    If EnumColumn = 1 Then
                        For i As Integer = 0 To UBound(InpArr, 1)
                            For i2 As Integer = 0 To UBound(InpArr, 2)
                                TmpArr(i, i2) = InpArr(CInt(EnumArr(i)), i2)
                            Next
                        Next
                    ElseIf EnumColumn = 2 Then
                        For i As Integer = 0 To UBound(InpArr, 2)
                            For i2 As Integer = 0 To UBound(InpArr, 1)
                                TmpArr(i2, i) = InpArr(i2, CInt(EnumArr(i)))
                            Next
                        Next
                    End If

                    Arr_Sort = TmpArr

                Else
                    Return Nothing
                End If

            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Produces four rows per element: its 1-based position, the 1-based position where its run of
    ''' equal values starts (the shared rank), its place within that run, and the run's length.
    ''' Example: {4,7,7,9} gives row 1 as 1,2,2,4, row 2 as 1,1,2,1 and row 3 as 1,2,2,1.
    ''' </summary>
    Function Arr_GetRanks(ByVal InpArr As Object)
        Dim TmpArr(3, UBound(InpArr)) As Object
        Dim i As Integer = 0
        While i <= UBound(InpArr)
            Dim TmpOrd As Object = i + 1
            Dim RunN2 As Object = i

            ' Extends the run while the next neighbour is equal. Values that are equal but not
            ' adjacent count as separate runs.
            While Not (RunN2 = UBound(InpArr))
                If InpArr(RunN2) <> InpArr(RunN2 + 1) Then
                    Exit While
                End If
                RunN2 += 1
            End While

            For i2 As Integer = i To CInt(RunN2)
                TmpArr(0, i2) = i2 + 1
                TmpArr(1, i2) = TmpOrd
                TmpArr(2, i2) = i2 - i + 1
                TmpArr(3, i2) = RunN2 - i + 1

                Dim ArrTest1 = TmpArr(0, i2)
                Dim ArrTest2 = TmpArr(1, i2)
                Dim ArrTest3 = TmpArr(2, i2)
                Dim ArrTest4 = TmpArr(3, i2)
            Next

            ' Jumps past the whole run so each element is written exactly once. An empty array
            ' skips the loop and returns an empty table.
            i = CInt(RunN2 + 1)
        End While
        Return TmpArr
    End Function

    ''' <summary>
    ''' Builds keys the way Arr_Sort does but never sorts them. Ranks follow the key order as given,
    ''' so ties are found only between neighbours.
    ''' </summary>
    Function Arr_Rank(ByVal InpArr As Object, Optional ByVal SortNum As Object = False, Optional ByVal SortCat As Object = Nothing, Optional ByVal EnumColumn As Object = Nothing, Optional ByVal DelimStr As Object = Nothing, Optional ByVal SortRangeStart As Object = Nothing, Optional ByVal SortRangeLen As Object = Nothing)
        Dim InpRank As Integer = InpArr.Rank
        Dim TmpSortArr() As Object

        Try
            If InpArr.Rank = 1 Then
                ReDim TmpSortArr(UBound(InpArr))

                ' Only the last key row of the two-dimensional branch is used below, together with
                ' SortCat and EnumColumn.
                If IsNothing(DelimStr) Or IsNothing(SortCat) Then
                    For i As Integer = 0 To UBound(InpArr)
                        TmpSortArr(i) = InpArr(i)
                    Next
                ElseIf Not (IsNothing(DelimStr)) AndAlso Not (IsNothing(SortCat)) Then
                    For i As Integer = 0 To UBound(InpArr)
                        TmpSortArr(i) = Split(InpArr(i), CStr(DelimStr))(SortCat)
                    Next
                Else
                    Return Nothing
                End If

            ElseIf InpArr.Rank = 2 Then
                If Not (IsNothing(SortCat)) Then
                    If IsNothing(EnumColumn) Then EnumColumn = 2

                    ReDim TmpSortArr(UBound(InpArr, EnumColumn))

                    For i As Integer = 0 To UBound(InpArr, EnumColumn)
                        If EnumColumn = 1 Then
                            TmpSortArr(i) = InpArr(i, SortCat)
                        ElseIf EnumColumn = 2 Then
                            TmpSortArr(i) = InpArr(SortCat, i)
                        End If
                    Next
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

            If CBool(SortNum) Then
                TmpSortArr = Arr_StngToIntArr(TmpSortArr)
            End If

            Dim TmpArr(3, UBound(TmpSortArr)) As Object

            For i = 0 To UBound(TmpSortArr)
                Dim TmpOrd As Object = i + 1
                Dim RunN2 As Object = i

                While Not (RunN2 = UBound(TmpSortArr))
                    If TmpSortArr(RunN2) <> TmpSortArr(RunN2 + 1) Then
                        Exit While
                    End If
                    RunN2 += 1
                End While

                For i2 As Integer = i To CInt(RunN2)
                    ' Unlike Arr_GetRanks, row 0 here holds the run's first position, not the
                    ' element's own. {4,7,7,9} gives 1,2,2,4 in both row 0 and row 1.
                    TmpArr(0, i2) = i + 1
                    TmpArr(1, i2) = TmpOrd
                    TmpArr(2, i2) = i2 - i + 1
                    TmpArr(3, i2) = RunN2 - i + 1
                Next

                ' Setting the loop variable to the run's end lets Next move on to the first
                ' element of the next run.
                i = CInt(RunN2)
            Next

            Return TmpArr

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module
