''' <summary>
''' Parses GenBank text line by line from a StreamReader and writes a GenBankFile back out.
''' Read_GenBankBlock and Read_GenBankFeature both read from a reader the caller shares across
''' calls. Each returns, as its last array element, the first line it did not consume, which the
''' caller passes back as LeadLine so no line is skipped between calls. Parsing fills a
''' GenBankFeature with location segments and qualifier properties. GetFeatureText renders a feature
''' again, putting SE_ properties first through SortProps. WriteGenBankFile uses both to rebuild a
''' whole file through a temporary file.
''' </summary>
Module Mod_GenBankFile
    ''' <summary>
    ''' Returns a three-string array: the upper-cased keyword from the first LeftMarg columns, the
    ''' text after the margin, and the line that stopped the read. With LeftMarg 12, "DEFINITION
    ''' Some text" gives keyword "DEFINITION" and text "Some text".
    ''' </summary>
    Public Function Read_GenBankBlock(ByVal SR As IO.StreamReader, _
                                   ByVal LeftMarg As Integer, _
                                   Optional ByVal LeadLine As String = "")
        Dim Line As String
        Dim TxtPart As String
        Dim AnnotType As String
        Dim RetPar(2) As String

        ' An empty LeadLine means start from the reader; otherwise the line a previous call
        ' stopped at is processed first.
        If LeadLine = "" Then
            Line = SR.ReadLine()
        Else
            Line = LeadLine
        End If

        Do While Not IsNothing(Line)
            If Left(Line, 6) = "ORIGIN" _
          Or Left(Line, 8) = "FEATURES" Then
                Exit Do
            End If

            AnnotType = UCase(Trim(Left(Line, LeftMarg)))
            TxtPart = Mid(Line, LeftMarg + 1)

            ' A second line with a keyword ends this block, so each call returns exactly one
            ' keyword and its continuation lines.
            If AnnotType <> "" Then
                If RetPar(0) <> "" Then
                    Exit Do
                Else
                    RetPar(0) = AnnotType
                End If
            Else
                If AnnotType <> "" Then
                    If RetPar(0) = "" Then
                        Continue Do
                    Else
                        RetPar(1) &= " "
                    End If
                End If
            End If

            ' Continuation text is concatenated straight onto the earlier text.
            RetPar(1) &= TxtPart

            Line = SR.ReadLine()
        Loop
        ' This is the next keyword line, an ORIGIN or FEATURES line, or Nothing at end of stream,
        ' for the caller to pass back as LeadLine.
        RetPar(2) = Line
        Return RetPar
    End Function

    ''' <summary>
    ''' Returns a two-element array: the parsed feature, or Nothing when no key or no segments were
    ''' found, and the first unconsumed line. OrigTxt collects the raw lines the feature was read
    ''' from.
    ''' </summary>
    Public Function Read_GenBankFeature(ByVal SR As IO.StreamReader, _
                               ByVal LeftMarg As Integer, _
                               Optional ByVal LeadLine As String = "")
        Dim Line As String
        Dim TxtPart As String
        Dim AnnotType As String
        Dim RetPar(1) As Object
        Dim Prop As GenBankFile.GenBankFeature.GBFeat_Property
        Dim Segm As GenBankFile.GenBankFeature.GBFeat_Segment
        Dim Feature As GenBankFile.GenBankFeature
        Dim OrigTxt As String

        If LeadLine = "" Then
            Line = SR.ReadLine()
        Else
            Line = LeadLine
        End If

        OrigTxt = Line

        Feature = New GenBankFile.GenBankFeature

        Do While Not IsNothing(Line)
            If Left(Line, 6) = "ORIGIN" Then Exit Do

            AnnotType = UCase(Trim(Left(Line, LeftMarg)))
            TxtPart = Mid(Line, LeftMarg + 1)

            ' A non-blank margin marks the feature key; lines with a blank margin before it are
            ' read past and kept only in OrigTxt.
            If AnnotType <> "" Then
                Feature.Type = AnnotType

                ' The word "complement" anywhere in the location, in any case, makes the whole
                ' feature Reverse.
                If InStr(TxtPart, "complement", CompareMethod.Text) > 0 Then
                    Feature.Orientation = En.Molecule.Orientation.Reverse
                Else
                    Feature.Orientation = En.Molecule.Orientation.Direct
                End If

                ' Location continuation lines are joined; Line is left at the next unread line.
                Line = SR.ReadLine()
                Do While Not IsNothing(Line)
                    If Left(Line, 6) = "ORIGIN" OrElse Trim(Left(Line, LeftMarg)) <> "" OrElse Left(Mid(Line, LeftMarg + 1), 1) = "/" Then Exit Do
                    TxtPart &= Trim(Mid(Line, LeftMarg + 1))
                    OrigTxt &= vbCrLf & Line
                    Line = SR.ReadLine()
                Loop
                Feature.LocStr = TxtPart

                ' Stripping the operators and the "<" and ">" markers leaves comma-separated
                ' ranges: "complement(join(<1..200,300..>450))" becomes "1..200,300..450", giving
                ' segments 1-200 and 300-450.
                TxtPart = UCase(TxtPart).Replace("COMPLEMENT", "").Replace("JOIN", "") _
                                        .Replace("(", "").Replace(")", "") _
                                        .Replace(">", "").Replace("<", "")

                Dim StrTemp As String
                Dim StopLoc, StartLoc As Object
                For Each StrTemp In Split(TxtPart, ",")

                    ' A lone position such as "17" becomes a segment starting and ending at 17;
                    ' Val takes only the leading number of each part.
                    If InStr(StrTemp, "..", CompareMethod.Binary) = 0 Then
                        StartLoc = Val(StrTemp)
                        StopLoc = Val(StrTemp)
                    Else
                        StartLoc = Val(Split(StrTemp, "..", , CompareMethod.Binary)(0))
                        StopLoc = Val(Split(StrTemp, "..", , CompareMethod.Binary)(1))
                    End If

                    Segm = Feature.AddSegment(Nothing)
                    Segm.StartPos = StartLoc
                    Segm.EndPos = StopLoc
                Next

                ' Only the first key line is processed; qualifiers are read by the loop below.
                Exit Do
            Else
                Line = SR.ReadLine()
                OrigTxt &= vbCrLf & Line
            End If

        Loop

        If Feature.Type <> "" Then

            ' Line already holds the first line after the location.
            OrigTxt &= vbCrLf & Line

            Do While Not IsNothing(Line)
                If Left(Line, 6) = "ORIGIN" Then Exit Do

                AnnotType = UCase(Trim(Left(Line, LeftMarg)))
                TxtPart = Mid(Line, LeftMarg + 1)

                ' The next feature key ends this feature and becomes the returned leftover line.
                If AnnotType <> "" Then
                    Exit Do
                ElseIf Left(TxtPart, 1) = "/" Then
                    ' SE_Checked sets Checked from its last character and is not stored as a
                    ' property, since GetFeatureText writes it separately.
                    If Left(TxtPart, Len("/SE_Checked=")) = "/SE_Checked=" Then
                        If Right(TxtPart, 1) = "1" Then
                            Feature.Checked = True
                        Else
                            Feature.Checked = False
                        End If
                        Line = SR.ReadLine : OrigTxt &= vbCrLf & Line
                        Continue Do
                    End If

                    Prop = Feature.AddProperty(Nothing)

                    ' The property type is the name between "/" and "=", so /gene="abc" gives type
                    ' "gene" and text "abc".
                    Prop.Type = Split(TxtPart, "=")(0).Replace("/", "")

                    If InStr(TxtPart, "=") > 0 Then
                        TxtPart = Mid(TxtPart, InStr(TxtPart, "=") + 1)

                        If InStr(TxtPart, """") > 0 Then
                            TxtPart = TxtPart.Replace("""", "")
                        Else
                            TxtPart = TxtPart.Replace("\", "")
                        End If
                    Else
                        ' A qualifier with no "=" gets empty text.
                        TxtPart = ""
                    End If

                    Prop.Text = TxtPart

                    Line = SR.ReadLine : OrigTxt &= vbCrLf & Line

                    ' Continuation lines of a qualifier run until a new key, a new "/" qualifier,
                    ' ORIGIN or end of stream, and are appended with no separator.
                    Do Until IsNothing(Line) OrElse Left(Line, 6) = "ORIGIN"
                        AnnotType = UCase(Trim(Left(Line, LeftMarg)))
                        TxtPart = Mid(Line, LeftMarg + 1)
                        If AnnotType <> "" OrElse Left(TxtPart, 1) = "/" Then
                            Exit Do
                        End If

                        If InStr(TxtPart, """") > 0 Then
                            TxtPart = TxtPart.Replace("""", "")
                        Else
                            TxtPart = TxtPart.Replace("\", "")
                        End If
                        Prop.Text &= TxtPart
                        Line = SR.ReadLine : OrigTxt &= vbCrLf & Line
                    Loop
                    Continue Do
                End If
                Line = SR.ReadLine : OrigTxt &= vbCrLf & Line
            Loop
            Feature.OrigTxt = OrigTxt


            ' A feature without segments is not returned, so RetPar(0) stays Nothing.
            If Not IsNothing(Feature.Segments) Then
                Feature.RelSegments = Feature.Get_RelSegments
                RetPar(0) = Feature
            End If
        End If

        ' The leftover line was appended to OrigTxt above but belongs to the next read, so it is
        ' removed.
        Feature.OrigTxt = Replace(Feature.OrigTxt, vbCrLf & Line, "")

        RetPar(1) = Line

        Return RetPar
    End Function

    ''' <summary>
    ''' Reorders F.Properties in place so types starting with "SE_" sort ahead of the rest, using
    ''' 0/1 keys; Array.Sort does not promise to keep the original order within each group.
    ''' </summary>
    Public Sub SortProps(ByVal F As GenBankFile.GenBankFeature)

        If IsNothing(F.Properties) Then Exit Sub

        Dim TypeSort(UBound(F.Properties)) As Integer
        For ii = 0 To UBound(F.Properties)
            If Left(F.Properties(ii).Type, 3) = "SE_" Then
                TypeSort(ii) = 0
            Else
                TypeSort(ii) = 1
            End If
        Next
        Array.Sort(TypeSort, F.Properties)
    End Sub

    ''' <summary>
    ''' Builds the GenBank lines for one feature: the key indented five spaces and padded to column
    ''' 21, the location, the SE_Checked line, then each property at column 22.
    ''' </summary>
    Public Function GetFeatureText(ByVal F As GenBankFile.GenBankFeature) As String
        Dim StrArr(3) As String
        Dim PreFix As String
        Dim GBLine As System.IO.StringWriter = New System.IO.StringWriter

        PreFix = ""
        PreFix = PreFix.PadLeft(21)

        StrArr(1) = ""
        StrArr(0) = "     " & F.Type
        StrArr(0) = StrArr(0).PadRight(21, " "c)

        For Each S In F.Segments
            If StrArr(1) <> "" Then StrArr(1) = StrArr(1) & ","
            ' Every segment is written as a range, so a single position 17 comes out as "17..17".
            StrArr(1) = StrArr(1) & S.StartPos & ".." & S.EndPos
        Next

        ' Segments 1-200 and 300-450 on the reverse strand give
        ' "complement(join(1..200,300..450))"; a single segment gets no join.
        If UBound(F.Segments) > 0 Then StrArr(1) = "join(" & StrArr(1) & ")"
        If F.Orientation = En.Molecule.Orientation.Reverse Then _
            StrArr(1) = "complement(" & StrArr(1) & ")"

        StrArr(0) &= StrArr(1)

        GBLine.WriteLine(StrArr(0))

        If F.Checked = True Then
            StrArr(2) = PreFix & "/SE_Checked=1"
        Else
            StrArr(2) = PreFix & "/SE_Checked=0"
        End If
        GBLine.WriteLine(StrArr(2))

        Dim L As String

        If Not IsNothing(F.Properties) Then
            ' SortProps changes the order of F's own property array, not a copy.
            SortProps(F)

            For Each P As GenBankFile.GenBankFeature.GBFeat_Property In F.Properties
                ' Numeric text is written bare; anything else is wrapped in quotes.
                If IsNumeric(P.Text) Then
                    L = P.Text
                Else
                    L = """" & P.Text & """"
                End If
                L = "/" & P.Type & "=" & L

                L = PreFix & L
                GBLine.WriteLine(L)
            Next
        End If

        Return GBLine.ToString
    End Function

    ''' <summary>
    ''' Writes into a temporary file and copies it over FilePath only after the whole file is
    ''' written, so a failure part way leaves the target untouched.
    ''' </summary>
    Public Sub WriteGenBankFile(ByVal FilePath As String, ByVal SF As GenBankFile)
        Dim tmpFile As String, Line As String, TxtTmp As String, Segm As String
        Dim StartPos As Integer
        Dim iK As Integer

        tmpFile = IO.Path.GetTempFileName
        Dim OutFile As New IO.StreamWriter(tmpFile)
        Dim SR As IO.StreamReader = Nothing
        Try

            Dim GB As New GenBankFile 'GB is for Saving only!
            ' All output is taken from the clone; SF itself is only cloned.
            GB = SF.Clone

            SR = New IO.StreamReader(GB.FilePath)

            Line = SR.ReadLine
            ' The first line is copied with the accession followed by three spaces replaced by the
            ' accession plus "_Ex".
            OutFile.WriteLine(Replace(Line, GB.Accession & "   ", GB.Accession & "_Ex"))

            ' Header lines are copied unchanged up to FEATURES; reaching end of file first throws.
            Do
                Line = SR.ReadLine
                If IsNothing(Line) Then Throw New IO.InvalidDataException("No FEATURES line in " & GB.FilePath)
                If UCase(Mid(Line, 1, 8)) = "FEATURES" Then Exit Do
                OutFile.WriteLine(Line)
            Loop

            If TxtTmp <> "" Then
                OutFile.WriteLine(TxtTmp)
            End If

            OutFile.WriteLine(Line)

            ' Export features
            For Each F As GenBankFile.GenBankFeature In GB.Features
                OutFile.Write(GetFeatureText(F))
            Next

            OutFile.WriteLine("ORIGIN      ")

            StartPos = 1
            ' Each line holds the start position right-aligned in 20 characters, then up to six
            ' 10-base blocks separated by spaces. For a 65-base sequence, the first line covers
            ' bases 1-60 and the second starts at 61 with the last 5 bases.
            Do
                Segm = StartPos
                Segm = Segm.PadLeft(20)
                For iK = 1 To 6
                    Segm &= " "
                    If StartPos + 9 <= Len(GB.Sequence) Then
                        Segm &= Mid(GB.Sequence, StartPos, 10)
                    Else
                        Segm &= Mid(GB.Sequence, StartPos, Len(GB.Sequence) - StartPos + 1)
                        StartPos = Len(GB.Sequence) + 1
                        Exit For
                    End If
                    StartPos = StartPos + 10
                Next
                OutFile.WriteLine(Segm)
            Loop While StartPos <= Len(GB.Sequence)
            OutFile.WriteLine("//")
            ' The source reader is closed before the copy, so FilePath may be the same file as
            ' GB.FilePath.
            SR.Close()
            OutFile.Close()

            IO.File.Copy(tmpFile, FilePath, True)
        Finally
            ' Closing the reader or writer a second time does nothing, so these calls also cover
            ' an exception raised before the closes in the Try block.
            If Not IsNothing(SR) Then SR.Close()
            OutFile.Close()
            If IO.File.Exists(tmpFile) Then IO.File.Delete(tmpFile)
        End Try
    End Sub

End Module
