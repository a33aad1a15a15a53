''' <summary>
''' Reads a tab-separated hairpin listing back into a RensaTraFile. Header lines are scanned for a
''' "&gt;Source:" line, which gives the sequence ID, and for the "&gt;Hairpins:" marker. Each
''' non-blank row up to "&gt;Sequence:" becomes a Hairpin, while its repeat and subset references
''' are kept as number lists. A second pass turns those numbers into hairpin objects once every row
''' has been read, because a row can refer to a later one. The line after "&gt;Sequence:" becomes
''' the sequence.
''' </summary>
Module Mod_RensaTraHairpins
    Public Function Read_RensaTraFile(ByVal RensaTraFFilePath As String) As Object
        Dim RensaTraFile1 As New RensaTraFile
        RensaTraFile1.Path = RensaTraFFilePath
        ' The reader is opened before the Try, and the Finally closes it on return, early exit and
        ' exceptions alike.
        Dim SR1 As New System.IO.StreamReader(RensaTraFile1.Path)
        Try
            Dim i As Integer = 0
            Dim Line As Object
            ' The first line is discarded, but the second stays in Line and is examined by the
            ' loop below, so a ">Source:" line there is still found.
            Line = SR1.ReadLine 'Column headers
            Line = SR1.ReadLine 'Source line
            Do
                ' If the file ends before a ">Hairpins:" header, the function returns Nothing instead
                ' of a RensaTraFile.
                If IsNothing(Line) Then Exit Function
                If Mid(Line, 1, 8) = ">Source:" Then
                    ' The ID is the second tab-separated field, so ">Source:" followed by a tab
                    ' and "abc" gives "abc".
                    RensaTraFile1.Properties.SeqID = Split(Line, vbTab)(1)
                End If
                If Line = ">Hairpins:" Then
                    Line = SR1.ReadLine 'Column headers
                    ' The first hairpin row is preloaded so that the row loop starts with it.
                    Line = SR1.ReadLine
                    Exit Do
                End If
                Line = SR1.ReadLine
            Loop
            Dim HPNum As Object = 0, HPProps As Object
            Dim ReptsTemp(), SubsTemp() As Object
            Dim Hairpins() As RensaTraFile.Hairpin
            Dim RepNums(), SubNums(), wind() As Integer
            Dim RepNum, SubNum As Object
            Dim RepHPs(), SubHPs() As RensaTraFile.Hairpin
            Dim TWin As Integer
            Do While Not IsNothing(Line) AndAlso Line <> ">Sequence:"
                ' Blank rows are skipped without being counted, so HPNum counts only real hairpin
                ' rows.
                If Line = "" Then
                Else
                    HPNum += 1
                    ' Both reference lists grow in step with HPNum, so index i always describes
                    ' the i-th row read.
                    ReDim Preserve SubsTemp(HPNum - 1), ReptsTemp(HPNum - 1)
                    Dim Temp As New RensaTraFile.Hairpin
                    ' Expected columns are number, name, orientation, class, parent, repeats,
                    ' subsets, start, size, two scores, energy, fold string and windows; a row
                    ' with fewer than 14 fields throws.
                    HPProps = Split(Line, vbTab)
                    Temp.StatSettings = RensaTraFile1.StatSettings
                    'Stored Parameters
                    Temp.Number = Val(HPProps(0))
                    Temp.Name = HPProps(1)
                    ' "D" maps to 0, and any other text maps to 1.
                    If HPProps(2) = "D" Then 'HP Margin orientation
                        Temp.Orientation = 0
                    Else
                        Temp.Orientation = 1
                    End If
                    Temp.HPClass = HPProps(3) 'HP Class
                    If HPProps(4) <> "" Then 'Parent
                        Temp.ParentNum = Val(HPProps(4))
                    Else
                        Temp.ParentNum = 0
                    End If
                    If HPProps(5) <> "" Then 'Repeat
                        ' The lists are separated by ", ", so "3, 7" becomes {3, 7}.
                        ReDim RepNums(UBound(Split(HPProps(5), ", ")))
                        For TWin = 0 To UBound(Split(HPProps(5), ", "))
                            RepNum = Val(Split(HPProps(5), ", ")(TWin))
                            RepNums(TWin) = RepNum
                        Next
                        ' Only numbers are stored here, because the referenced rows may not have
                        ' been read yet.
                        ReptsTemp(HPNum - 1) = RepNums
                    Else
                        ReptsTemp(HPNum - 1) = Nothing
                    End If
                    If HPProps(6) <> "" Then 'Subset
                        ReDim SubNums(UBound(Split(HPProps(6), ", ")))
                        For TWin = 0 To UBound(Split(HPProps(6), ", "))
                            SubNum = Val(Split(HPProps(6), ", ")(TWin))
                            SubNums(TWin) = SubNum
                        Next
                        SubsTemp(HPNum - 1) = SubNums
                    Else
                        SubsTemp(HPNum - 1) = Nothing
                    End If
                    Temp.StartPos = Val(HPProps(7))
                    Temp.Size_Val = Val(HPProps(8))
                    Temp.RefScore = Val(HPProps(9))
                    Temp.BasScore = Val(HPProps(10))
                    Temp.Energy = Val(HPProps(11))
                    Temp.FoldString = HPProps(12)
                    If HPProps(13) <> "" Then 'Windows
                        ReDim wind(UBound(Split(HPProps(13), ", ")))
                        For TWin = 0 To UBound(Split(HPProps(13), ", "))
                            wind(TWin) = Val(Split(HPProps(13), ", ")(TWin))
                        Next
                        Temp.Windows = wind
                    Else
                        Temp.Windows = Nothing
                    End If
                    If IsNothing(Hairpins) Then
                        ReDim Hairpins(0)
                    Else
                        ' The array grows by one slot per row, and the first row creates it.
                        ReDim Preserve Hairpins(HPNum - 1)
                    End If
                    Hairpins(HPNum - 1) = Temp
                End If
                Line = SR1.ReadLine
            Loop
            ' This line follows ">Sequence:"; if the loop instead ended at the end of the file,
            ' this read returns Nothing.
            RensaTraFile1.Properties.Sequence = SR1.ReadLine

            SR1.Close()
            ' References are 1-based positions in reading order, not the Number column, so a
            ' repeat value of 2 points to the second row read. With no rows the loop does not run
            ' and Hairpins is stored as Nothing.
            For i = 0 To HPNum - 1
                If Not IsNothing(ReptsTemp(i)) Then
                    ReDim RepHPs(UBound(ReptsTemp(i)))
                    For TWin = 0 To UBound(ReptsTemp(i))
                        ' A reference beyond the number of rows read throws and leaves through the
                        ' Finally.
                        RepHPs(TWin) = Hairpins(ReptsTemp(i)(TWin) - 1)
                    Next
                    Hairpins(i).Repeat_HPs = RepHPs
                Else
                    Hairpins(i).Repeat_HPs = Nothing
                End If
                If Not IsNothing(SubsTemp(i)) Then
                    ReDim SubHPs(UBound(SubsTemp(i)))
                    For TWin = 0 To UBound(SubsTemp(i))
                        SubHPs(TWin) = Hairpins(SubsTemp(i)(TWin) - 1)
                    Next
                    Hairpins(i).Sub_HPs = SubHPs
                Else
                    Hairpins(i).Sub_HPs = Nothing
                End If
            Next
            RensaTraFile1.Hairpins = Hairpins
            Return RensaTraFile1
        Finally
            SR1.Close()
        End Try
    End Function
End Module
