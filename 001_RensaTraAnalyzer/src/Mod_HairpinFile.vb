Module Mod_HairpinFile

#Region "Methods"


    ''' <summary>
    ''' Walks the running index up from 1 and returns an Object array of (IndCntr, SizeDiff). Ind
    ''' must be 1 or more, because the loop only stops when CurInd equals Ind. With MaxSize 4, the
    ''' indices 1 to 6 give (0,2), (0,4), (1,1), (1,3), (2,2) and (2,4).
    ''' </summary>
    Public Function Stats_GetSpecs(ByVal Ind As Integer, ByVal MaxSize As Integer)
        ' - returns the Difference between loop start and total size for a given index and a maximum total size  -
        Dim SizeDiff As Integer = 2
        Dim IndCntr As Integer = 0
        Dim CurInd As Integer = 1
        If MaxSize = 1 Then                     ' check if the size range is considered
            SizeDiff = 1
            IndCntr = 1
        Else
            SizeDiff = 2
            IndCntr = 0
        End If

        CurInd = 1                              ' start loop
        Do
            ' On overrun, the sizes of the next difference start at the difference itself, so
            ' every size keeps the parity of its difference.
            If SizeDiff > MaxSize Then
                IndCntr += 1                    ' increase Difference
                SizeDiff = IndCntr              ' reset size
            End If
            If CurInd = Ind Then Exit Do        ' if index is reached, leave here (thus CurInd and SizeDIff are stored
            CurInd += 1                         ' else increase index by one
            SizeDiff += 2                       ' and size Difference by two, as only even sizes are allowed
        Loop
        Dim ReturnArray(1) As Object
        ReturnArray(0) = IndCntr
        ReturnArray(1) = SizeDiff
        Return ReturnArray
    End Function

    ''' <summary>
    ''' Counterpart of Stats_GetSpecs. With MaxSize 4, SizeDiff 1 and Size 3, the first loop adds
    ''' Int(4/2) = 2 and the second adds 2 for sizes 1 and 3, giving index 4.
    ''' </summary>
    Public Function Stats_GetIndex(ByVal SizeDiff As Integer, ByVal Size As Integer, ByVal MaxSize As Integer) As Integer
        ' - returns the index for given size Difference and size and maximum size -
        Dim Index As Integer = 0

        'while still in absolute Difference ranges
        Dim CurSizDiff As Integer
        For CurSizDiff = 0 To SizeDiff - 1
            ' Int floors the Double quotient, so an odd remainder is dropped, e.g. Int(3/2) = 1.
            Index += Int((MaxSize - CurSizDiff) / 2)    ' one size Difference can always pair with absoluteDifference/2 sizes. This prevents overrun of hairpin sizes that are longer than specified by user
            If CurSizDiff > 0 Then Index += 1           ' if more than one Difference is to be checked, increase index because the same size can be legimitate for muliple sizeDifferences
        Next CurSizDiff

        'while still in size ranges
        Dim CurSize As Integer
        If SizeDiff > 0 Then
            For CurSize = SizeDiff To Size Step 2
                Index += 1          ' index +1 for every size step of two (only even size steps are possible)
            Next CurSize
        Else
            For CurSize = 2 To Size Step 2
                Index += 1          ' if sizeDifferece is 0 or 1 (the latter one not being considered and being skipped above), starting size for index addiction would be 2 because no hairpin is available for size 0
            Next
        End If
        Return Index
    End Function

    ''' <summary>
    ''' Total count of indices over the differences 0 to MaxDiff, using the same sum as the first
    ''' loop of Stats_GetIndex but including MaxDiff itself. MaxDiff 2 and MaxSize 4 give 6, the
    ''' last index Stats_GetSpecs reaches in that case.
    ''' </summary>
    Public Function Stats_GetIndCnt(ByVal MaxDiff, ByVal MaxSize)
        Dim DiffCnt As Integer = 0
        Dim Ind As Integer
        For CurSize As Integer = 0 To MaxDiff
            Ind += Int((MaxSize - CurSize) / 2)
            If CurSize > 0 Then Ind += 1
        Next
        Return Ind
    End Function

    ''' <summary>
    ''' Positions are 1-based as in Mid, and characters other than brackets are skipped. Returns 0
    ''' when Startpos holds no bracket or no partner exists. For "((..))", position 1 gives 6 and
    ''' position 6 gives 1.
    ''' </summary>
    Public Function FindPartner(ByVal Startpos, ByVal FoldStr)          ' detects the coorespandong closing bracket for a given opening bracket and vice verse. Returns Index of partenr bracket
        Dim StartVal, CloseVal As Object
        ' Counts the start bracket itself, so the partner is the bracket at which the count drops
        ' back to 0.
        Dim SearchCnter As Object = 1
        CloseVal = 0
        StartVal = Startpos
        If Mid(FoldStr, Startpos, 1) = "(" Then     ' if startpoint is an opening bracket the search litareally begins at this point...
            Do
                StartVal += 1
                If StartVal > Len(FoldStr) Then Exit Do
                If Mid(FoldStr, StartVal, 1) = "(" Then
                    SearchCnter += 1
                ElseIf Mid(FoldStr, StartVal, 1) = ")" Then
                    SearchCnter -= 1
                End If
                If SearchCnter = 0 Then
                    CloseVal = StartVal
                    Exit Do
                End If
            Loop
        ElseIf Mid(FoldStr, Startpos, 1) = ")" Then      'if startpoint is an closinf bracket the search goes backwards to the beginning...
            Do
                StartVal -= 1
                If StartVal = 0 Then Exit Do
                If Mid(FoldStr, StartVal, 1) = ")" Then
                    SearchCnter += 1
                ElseIf Mid(FoldStr, StartVal, 1) = "(" Then
                    SearchCnter -= 1
                End If
                If SearchCnter = 0 Then
                    CloseVal = StartVal
                    Exit Do
                End If
            Loop
        End If
        Return CloseVal
    End Function

    ''' <summary>
    ''' There is one row per digit of the length, with each number right-aligned over its character.
    ''' A length of 12 gives "         111" and "123456789012" above the fold string. An empty
    ''' string gives just a line break.
    ''' </summary>
    Public Function NumberFoldStr(ByVal FoldStr As String)      ' - function writes the position number above every char of the input string, one row per digit, returned in one String together with the input string -
        Dim CurString As String
        Dim StrLength As Integer = Len(FoldStr)
        Dim ReturnString As String
        Dim TempStrArr(Len(StrLength.ToString) - 1) As Object
        For CurPos = 1 To StrLength
            CurString = CurPos.ToString
            While Len(CurString) < Len(StrLength.ToString)          'if string is to small, add zeros in front
                CurString = "0" & CurString
            End While
            Dim CurSearchPos As Integer = 1
            ' CurPos is at least 1, so some digit is nonzero and this loop stops inside the
            ' string.
            While Mid(CurString, CurSearchPos, 1) = 0        ' replace leading zeros by blanks (so no leading 0 in Numberstring will be seen)
                Mid(CurString, CurSearchPos, 1) = " "
                CurSearchPos += 1
            End While
            For CurSPos = 1 To Len(CurString)
                TempStrArr(CurSPos - 1) &= Mid(CurString, CurSPos, 1)           ' write each column of the number into its row of the string array
            Next
        Next
        For CurIPos = 0 To UBound(TempStrArr)
            If CurIPos > 0 Then ReturnString &= vbNewLine           ' add a new line in each iteration (beside the first one)
            ReturnString &= TempStrArr(CurIPos)                     ' TempStrArr consits of the rows of the String - therefore add each arr element seperated by a new line
        Next
        ReturnString &= vbNewLine & FoldStr     'return the Numberstring and the Foldstring (so the full original string), seperated by a new line
        Return ReturnString
    End Function

#End Region

End Module
