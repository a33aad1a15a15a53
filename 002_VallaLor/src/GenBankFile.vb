' Reads and writes sequence records in the GenBank flat format, and also accepts FASTA or bare
' nucleotide text, keeping the parsed header fields, references, comments and features on one
' object. ReadFile first splits the LOCUS line into tokens by position. It then hands the header
' blocks to Read_GenBankBlock and the feature table to Read_GenBankFeature, and finally gathers
' the ORIGIN lines through CheckSeq into Sequence. The Add methods grow their arrays one slot at a
' time with ReDim Preserve. Each stored feature gets ParentFile set back to this file, which
' Number, Get_Sequence and IDProperty depend on. WriteFile puts the LOCUS fields at fixed columns
' and then writes the features and a numbered sequence block, using the same column layout that
' ReadFile expects.
Imports VallaLor.Mod_ArrayOps

Public Class GenBankFile
    Inherits NucFile

    Public LocusName As String
    Public GBDate As String
    Public Definition As String
    Public Accession As String
    Public Keywords As String
    Public Version As String
    Public Source As String
    Public Organism As String
    Public Comments() As String
    Public References() As GenBankReference

    Public FeatNameType As String
    Public SeqType As En.Molecule.Type
    Public Conformation As En.Molecule.Conformation
    Public Features() As GenBankFeature


    Public Property Type() As En.File.Type
        Get
            Return Type_Val
        End Get
        Set(ByVal Val As En.File.Type)
            Type_Val = Val
        End Set
    End Property

    Private Type_Val As En.File.Type

    ''' <summary>
    ''' Stores the date as GenBank-style DD-MON-YYYY text in GBDate, the same field that ReadFile
    ''' fills from the seventh LOCUS token.
    ''' </summary>
    Public Sub SetDate(ByVal SDate As Date)
        Dim MonStr As String = "JANFEBMARAPRMAYJUNJULAUGSEPOCTNOVDEC"
        ' The month picks a 3-letter slice at (Month - 1) * 3 + 1, so month 3 starts at 7.
        ' PadLeft puts a zero before the day, so day 5 becomes "05".
        Me.GBDate = (SDate.Day.ToString.PadLeft(2, "0"c) + "-" + Mid(MonStr, (SDate.Month - 1) * 3 + 1, 3) + "-" + SDate.Year.ToString.PadRight(4))
    End Sub
    ''' <summary>
    ''' Any type other than DNA or RNA, including Protein, maps to 2, so an ascending sort puts DNA
    ''' first, then RNA, then the rest.
    ''' </summary>
    Public Function SeqTypeNum() As Integer 'Convert sequence type value to integer (for sorting purposes)
        If Me.SeqType = En.Molecule.Type.DNA Then Return 0
        If Me.SeqType = En.Molecule.Type.RNA Then Return 1
        Return 2
    End Function
    ''' <summary>
    ''' Grows Comments by one slot and stores the text there. A Nothing argument leaves the new slot
    ''' empty, and the function then returns Nothing.
    ''' </summary>
    Public Function AddComment(Optional ByVal AddComm As String = "")
        If IsNothing(Comments) Then
            ReDim Comments(0)
        Else
            ReDim Preserve Comments(UBound(Comments) + 1)
        End If
        If Not IsNothing(AddComm) Then
            Comments(UBound(Comments)) = AddComm
        End If
        Return Comments(UBound(Comments))
    End Function
    ''' <summary>
    ''' The stored entry is a MemberwiseClone of the argument, so later edits to the caller's object
    ''' do not reach the file. Without an argument a blank reference is stored instead, and ReadFile
    ''' fills in the returned object directly.
    ''' </summary>
    Public Function AddReference(Optional ByVal AddRef As GenBankReference = Nothing) As GenBankReference
        If IsNothing(References) Then
            ReDim References(0)
        Else
            ReDim Preserve References(UBound(References) + 1)
        End If
        If Not IsNothing(AddRef) Then
            References(UBound(References)) = AddRef.Clone()
        Else
            Dim NewRef As New GenBankReference
            References(UBound(References)) = NewRef
        End If
        Return References(UBound(References))
    End Function

    ''' <summary>
    ''' MemberwiseClone is shallow: the copy shares the Comments, References and Features arrays
    ''' with the original, so adding to one can affect the other.
    ''' </summary>
    Function Clone()
        Return Me.MemberwiseClone
    End Function

    ''' <summary>
    ''' The file's first line decides the format: a LOCUS line means GenBank, a line starting with
    ''' "&gt;" means FASTA, and anything else is read as plain nucleotide text.
    ''' </summary>
    Public Shared Function ReadFile(ByVal FilePath As String, Optional ByVal SupressMessages As Boolean = False) As GenBankFile
        'This will attempt to open a file at the given location as a GenBank file.
        'System isn't perfect, so if things don't work, look for problems in the file
        Dim gb As New GenBankFile
        gb.FilePath = FilePath
        Dim CharCount As Integer = 0
        ' The reader is opened before the Try, so the Finally block closes it on every path once
        ' it exists, including when parsing throws.
        Dim sgb As New System.IO.StreamReader(FilePath)
        Try
            Dim Xgbsub As GenBankReference
            Dim Line As String
            Dim PrevPos As Integer
            Dim TempStr As String
            Line = sgb.ReadLine
            If Left(Line, 5) = CStr("LOCUS") Then
                'GenBank File Works On
                gb.Type = En.File.Type.GenBank
                Dim XL As Integer
                Dim XNum As Integer
                Dim Cap2 As String
                Dim GenBank_Block As Object
                Dim TempLong As Integer
                ' XNum counts whitespace-separated tokens after column 6. Token 0 is the locus
                ' name, 1 the length, 3 the molecule type, 4 the conformation and 6 the date.
                ' Tokens 2 and 5 are read but not stored.
                XNum = 0 'Cycles through the items in a gendbank locus line
                For XL = 6 To Len(Line)
                    If Not Mid(Line, XL, 1) = CStr(" ") Then
                        Cap2 = ""
                        ' PrevPos becomes the zero-based column of the locus name and is passed to
                        ' Read_GenBankBlock as the header indentation. With "LOCUS" plus seven
                        ' spaces, as WriteFile produces, the name starts at column 13, so PrevPos
                        ' is 12.
                        If XNum = 0 Then PrevPos = CInt(XL - 1)
                        ' The inner loop leaves XL on the space after the token, and the For
                        ' loop's Next then steps past that space.
                        Do While (Not Mid(Line, XL, 1) = CStr(" ") AndAlso XL <= Len(Line))
                            Cap2 = Cap2 & Mid(Line, XL, 1)
                            XL = XL + 1
                        Loop

                        If XNum = 0 Then
                            'Locus Name
                            gb.LocusName = Cap2
                        ElseIf XNum = 1 Then
                            'Sequence Length
                            TempLong = Val(Cap2)
                        ElseIf XNum = 3 Then
                            'Nucleotide Type
                            If Cap2.EndsWith("DNA") Then
                                gb.SeqType = En.Molecule.Type.DNA
                            ElseIf Cap2.EndsWith("RNA") Then
                                gb.SeqType = En.Molecule.Type.RNA
                            Else
                                gb.SeqType = En.Molecule.Type.Protein
                            End If
                        ElseIf XNum = 4 Then
                            'Circularity
                            If Cap2 = CStr("circular") Then
                                gb.Conformation = En.Molecule.Conformation.Circular
                            Else
                                gb.Conformation = En.Molecule.Conformation.Linear
                            End If
                        ElseIf XNum = 6 Then
                            'Date
                            gb.GBDate = Cap2
                        End If
                        XNum = XNum + 1
                    End If

                Next
                Line = sgb.ReadLine()

                ' Each result from Read_GenBankBlock is used as a three-item array: the keyword,
                ' its text, and the line that follows the block. Line advances through the third
                ' item.
                Do While Not Line Is Nothing AndAlso Not Left(Line, 6) = CStr("ORIGIN")
                    GenBank_Block = Read_GenBankBlock(sgb, PrevPos, Line)
                    If GenBank_Block(0) = CStr("DEFINITION") Then
                        gb.Definition = GenBank_Block(1)
                    ElseIf GenBank_Block(0) = CStr("ACCESSION") Then
                        gb.Accession = GenBank_Block(1)
                    ElseIf GenBank_Block(0) = CStr("VERSION") Then
                        gb.Version = GenBank_Block(1)
                    ElseIf GenBank_Block(0) = CStr("KEYWORDS") Then
                        gb.Keywords = GenBank_Block(1)
                    ElseIf GenBank_Block(0) = CStr("SOURCE") Then
                        gb.Source = GenBank_Block(1)
                    ElseIf GenBank_Block(0) = CStr("ORGANISM") Then
                        gb.Organism = GenBank_Block(1)
                    ElseIf GenBank_Block(0) = CStr("REFERENCE") Then
                        ' A REFERENCE block takes its name from the block text. The following
                        ' lines that start with a space are then read as sub-blocks and stored on
                        ' this reference until an unindented line appears.
                        Xgbsub = gb.AddReference()
                        Xgbsub.Name = GenBank_Block(1)
                        Line = GenBank_Block(2)
                        Do While Left(Line, 1) = CStr(" ")
                            GenBank_Block = Read_GenBankBlock(sgb, PrevPos, Line)
                            If GenBank_Block(0) = CStr("TITLE") Then
                                Xgbsub.Title = GenBank_Block(1)
                            ElseIf GenBank_Block(0) = CStr("AUTHORS") Then
                                Xgbsub.Authors = GenBank_Block(1)
                            ElseIf GenBank_Block(0) = CStr("JOURNAL") Then
                                Xgbsub.Journal = GenBank_Block(1)
                            ElseIf GenBank_Block(0) = CStr("MEDLINE") Then
                                Xgbsub.Medline = GenBank_Block(1)
                            ElseIf GenBank_Block(0) = CStr("PUBMED") Then
                                Xgbsub.PubMed = GenBank_Block(1)
                            End If
                            Line = GenBank_Block(2)
                        Loop
                    ElseIf GenBank_Block(0) = CStr("COMMENT") Then
                        gb.AddComment(GenBank_Block(1))
                        Line = GenBank_Block(2)
                    End If
                    ' Reassigning Line here means every branch, including unknown keywords,
                    ' continues from the line after its block.
                    Line = GenBank_Block(2)

                    ' The header loop stops when the next line begins FEATURES, or when the block
                    ' just read was ORIGIN.
                    If Left(GenBank_Block(2), 8) = CStr("FEATURES") Then
                        Exit Do
                    ElseIf GenBank_Block(0) = CStr("ORIGIN") Then
                        Exit Do
                    End If
                Loop

                Do While Not Line Is Nothing
                    If UCase(Left(Line, 8)) = CStr("FEATURES") Then
                        ' InStr is one-based, so subtracting 1 gives the zero-based column of the
                        ' qualifier text. For "FEATURES" followed by 13 spaces, InStr returns 22
                        ' and PrevPos becomes 21.
                        PrevPos = InStr(UCase(Line), UCase("Location/Qualifiers")) - 1
                        Line = sgb.ReadLine
                        While Not Line Is Nothing
                            If Left(Line, 6) = CStr("ORIGIN") Then
                                ' This Exit Do leaves the outer Do loop, not only the inner While,
                                ' so Line stays on the ORIGIN line.
                                Exit Do
                            End If
                            ' Read_GenBankFeature returns a two-item array: a feature or Nothing,
                            ' and the next line. Only non-Nothing features are added, through
                            ' AddFeature, which clones them and sets their ParentFile.
                            GenBank_Block = Read_GenBankFeature(sgb, PrevPos, Line)
                            Dim Feat_Type As Object
                            If Not IsNothing(GenBank_Block(0)) Then
                                Feat_Type = GenBank_Block(0).type
                                gb.AddFeature(GenBank_Block(0))
                            End If

                            Line = GenBank_Block(1)
                        End While
                    ElseIf Left(Line, 6) = CStr("ORIGIN") Then
                        Exit Do
                    End If
                    Line = sgb.ReadLine
                Loop
                ' Any blocks that remain before ORIGIN are read and discarded.
                Do While Not Line Is Nothing AndAlso Not UCase(Left(Line, 6)) = CStr("ORIGIN")
                    GenBank_Block = Read_GenBankBlock(sgb, PrevPos, Line)
                    Line = GenBank_Block(2)
                Loop
                ' This loop consumes the ORIGIN line itself, so the sequence loop starts on the
                ' first line of bases.
                Do While Not Line Is Nothing
                    If Left(Line, 6) = CStr("ORIGIN") Then
                        Line = sgb.ReadLine
                        Exit Do
                    End If
                    Line = sgb.ReadLine
                Loop

                Dim CharCnt As Integer
                Dim TempNuc As Object
                CharCnt = 0
                ' Sequence lines run until a line that is exactly "//" or the end of the file. For
                ' each line, the first CheckSeq result is appended to the sequence and the second
                ' is added to CharCnt.
                Do While Not Line Is Nothing
                    If CStr(Line) = CStr("//") Then Exit Do
                    TempNuc = CheckSeq(Line, True)
                    TempStr &= TempNuc(0)
                    CharCount += Len(TempStr)
                    CharCnt += TempNuc(1)
                    Line = sgb.ReadLine
                Loop
                gb.Sequence = TempStr
            Else
                'Not a GenBank File
                If Left(Line, 1) = CStr(">") Then
                    gb.Type = En.File.Type.FASTA
                    ' LocusName keeps the whole header line, including the leading ">".
                    gb.LocusName = Line
                    ' The record ends at the next header line.
                    Line = Split(sgb.ReadToEnd, vbLf & ">")(0)
                Else
                    gb.Type = En.File.Type.Nucleotide
                    ' The first line is kept and the rest of the file is appended, so the entire
                    ' text goes through CheckSeq.
                    Line += sgb.ReadToEnd
                End If
                Dim RDNuc As Object
                RDNuc = CheckSeq(Line, True)
                gb.Sequence = RDNuc(0)
                ' Sequence has already been assigned at this point, so the message only warns and
                ' the result is still returned.
                If RDNuc(1) > 0 Then
                    If Not SupressMessages Then MsgBox("Invalid Characters in Nucleotide File!")
                End If
            End If
        Finally
            sgb.Close()
        End Try
        Return gb

    End Function
    ''' <summary>
    ''' An empty path falls back to FilePath. If that is also empty, nothing is written.
    ''' </summary>
    Public Sub WriteFile(Optional ByVal GBFPath As String = "")
        If GBFPath = "" Then GBFPath = Me.FilePath
        If GBFPath = "" Then Exit Sub

        ' StreamWriter opened this way replaces any existing file at the path.
        Dim sw As New System.IO.StreamWriter(GBFPath)
        Try
            Dim TempStr As String
            Dim NucTot As Integer

            ' Padding to fixed widths places the length at column 35, the molecule type at 48, the
            ' conformation at 56 and the date at 65. "LOCUS" plus seven spaces puts the name at
            ' column 13, which ReadFile turns into PrevPos 12.
            TempStr = "LOCUS       " + Me.LocusName
            TempStr = TempStr.PadRight(34) 'Adds Spaces
            TempStr += CStr(Len(Me.Sequence)) & " bp"
            TempStr = TempStr.PadRight(47) 'Adds Spaces
            If Me.SeqType = "1" Then TempStr += "RNA" Else If Me.SeqType = "2" Then TempStr += "Protein" Else TempStr += "DNA"
            TempStr = TempStr.PadRight(55) 'Adds Spaces

            ' A Conformation value of 0 writes "linear", and any other value writes "circular".
            If Me.Conformation = 0 Then
                TempStr += "linear"
            Else
                TempStr += "circular"
            End If
            TempStr = TempStr.PadRight(64) 'Adds Spaces
            TempStr += Me.GBDate
            sw.WriteLine(TempStr)
            sw.WriteLine("DEFINITION  " + Me.Definition)
            sw.WriteLine("ACCESSION   " + Me.Accession)
            ' This header puts "Location/Qualifiers" at zero-based column 21, which ReadFile takes
            ' as the feature indentation.
            sw.WriteLine("FEATURES             Location/Qualifiers")

            If Not IsNothing(Features) Then
                For Each Feat In Features
                    sw.Write(GetFeatureText(Feat))
                Next
            End If
            sw.WriteLine("ORIGIN      ")
            ' Each row begins with the one-based position of its first base, right-aligned in 20
            ' characters, followed by up to six groups of 10 bases. For 125 bases the rows start
            ' at 1, 61 and 121, and the last row holds bases 121 to 125. A short final group sets
            ' NucTot past the end, which ends both loops. An empty sequence still writes one row
            ' labelled 1.
            NucTot = 1
            Do
                TempStr = CStr(NucTot)
                TempStr = TempStr.PadLeft(20)

                For XL1 = 1 To 6
                    TempStr += " "
                    If NucTot + 9 <= Len(Me.Sequence) Then
                        TempStr += Mid(Me.Sequence, NucTot, 10)
                    Else
                        TempStr += Mid(Me.Sequence, NucTot, Len(Me.Sequence) - NucTot + 1)
                        NucTot = Len(Me.Sequence) + 1
                        Exit For
                    End If
                    NucTot += 10
                Next
                sw.WriteLine(TempStr)
                If NucTot > Len(Me.Sequence) Then Exit Do
            Loop
            sw.WriteLine("//")
        Finally
            sw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' All fields are strings, so a MemberwiseClone copy can be edited without affecting the
    ''' original.
    ''' </summary>
    Public Class GenBankReference 'Entry Exists for each Reference, InGenBank File  
        Public Name As String
        Public Authors As String
        Public Title As String
        Public Journal As String
        Public Medline As String
        Public PubMed As String
        Function Clone()
            Return Me.MemberwiseClone
        End Function
    End Class
    ''' <summary>
    ''' A given feature is stored as a shallow clone, so its Segments and Properties arrays stay
    ''' shared with the source. ParentFile is always reset to this file, which re-parents features
    ''' copied from another file.
    ''' </summary>
    Public Function AddFeature(Optional ByVal AddFeat As GenBankFeature = Nothing) As GenBankFeature
        If IsNothing(Features) Then
            ReDim Features(0)
        Else
            ReDim Preserve Features(UBound(Features) + 1)
        End If
        Features(UBound(Features)) = New GenBankFeature
        If Not IsNothing(AddFeat) Then
            Features(UBound(Features)) = AddFeat.Clone
        End If
        Features(UBound(Features)).ParentFile = Me
        Return Features(UBound(Features))
    End Function
    ''' <summary>
    ''' Array.IndexOf compares with Equals. GenBankFeature does not override Equals, so this finds
    ''' the given instance, not an equal-looking copy.
    ''' </summary>
    Public Sub RemoveFeature(ByVal RFeature As GenBankFeature)
        Arr_RemoveItems(Features, Array.IndexOf(Features, RFeature), 1)
    End Sub
    Public Sub RemoveFeature(ByVal RFeatureInd As Integer)
        Arr_RemoveItems(Features, RFeatureInd, 1)
    End Sub
    ''' <summary>
    ''' Returns 0 when Features has never been allocated.
    ''' </summary>
    Public Function FeatureCount()
        If IsNothing(Features) Then Return 0
        Return UBound(Features) + 1
    End Function

    ''' <summary>
    ''' The feature's span runs from the first segment's start to the last segment's end, so
    ''' StartPos, EndPos, Size and Get_Sequence rely on Segments being in ascending position order.
    ''' </summary>
    Public Class GenBankFeature
        Public OrigTxt As String
        Public ParentFile As GenBankFile
        Public Type As String
        Public LocStr As String
        Public Segments() As GBFeat_Segment
        Public RelSegments() As GBFeat_Segment
        Public Orientation As En.Molecule.Orientation
        Public Properties() As GBFeat_Property
        Public Checked As Boolean

        ''' <summary>
        ''' Returns the one-based position in the parent's Features. Array.IndexOf gives -1 when the
        ''' feature is absent, so the result is then 0.
        ''' </summary>
        Public Function Number() As Integer
            Return Array.IndexOf(Me.ParentFile.Features, Me) + 1
        End Function
        Public Function StartPos() As Integer
            Return Me.Segments(0).StartPos
        End Function
        Public Function EndPos() As Integer
            Return Me.Segments(UBound(Me.Segments)).EndPos
        End Function
        Public Function Size() As Integer
            Return (Me.EndPos() - Me.StartPos() + 1)
        End Function
        ''' <summary>
        ''' Returns the whole span, gaps between segments included. With segments 10-20 and 30-35,
        ''' it returns the 26 bases from 10 to 35, reverse-complemented when the orientation is not
        ''' Direct.
        ''' </summary>
        Public Function Get_Sequence() As String
            If Me.Orientation = En.Molecule.Orientation.Direct Then Return Mid(Me.ParentFile.Sequence, Me.StartPos(), Me.Size())
            Return RevCompSeq(Mid(Me.ParentFile.Sequence, Me.StartPos(), Me.Size()))
        End Function

        ''' <summary>
        ''' Converts segments to one-based positions within the feature and returns a new array
        ''' without setting RelSegments. For segments 10-20 and 30-35, Direct gives 1-11 and 21-26.
        ''' Reverse counts from the feature's end and reverses the order, giving 1-6 (from 30-35)
        ''' and then 16-26 (from 10-20).
        ''' </summary>
        Public Function Get_RelSegments()
            Dim RelSegs(UBound(Me.Segments)) As GBFeat_Segment
            Dim X As Integer
            For X = 0 To UBound(Me.Segments)
                RelSegs(X) = New GBFeat_Segment
                If Me.Orientation = En.Molecule.Orientation.Direct Then
                    RelSegs(X).StartPos = Me.Segments(X).StartPos - Me.StartPos + 1
                    RelSegs(X).EndPos = Me.Segments(X).EndPos - Me.StartPos + 1
                Else
                    RelSegs(X).StartPos = Me.EndPos - Me.Segments(UBound(Me.Segments) - X).EndPos + 1
                    RelSegs(X).EndPos = Me.EndPos - Me.Segments(UBound(Me.Segments) - X).StartPos + 1
                End If
            Next X
            Return RelSegs
        End Function

        Function Clone()
            Return Me.MemberwiseClone
        End Function

        ''' <summary>
        ''' Same growth pattern as AddFeature; a given segment is stored as a clone.
        ''' </summary>
        Public Function AddSegment(Optional ByVal AddSeg As GBFeat_Segment = Nothing)
            If IsNothing(Segments) Then
                ReDim Segments(0)
            Else
                ReDim Preserve Segments(UBound(Segments) + 1)
            End If
            Segments(UBound(Segments)) = New GBFeat_Segment
            If Not IsNothing(AddSeg) Then Segments(UBound(Segments)) = AddSeg.Clone
            Return Segments(UBound(Segments))
        End Function
        Public Function SegmentCount()
            If IsNothing(Segments) Then Return 0
            Return UBound(Segments) + 1
        End Function
        Public Sub RemoveSegment(ByVal RSeg As GBFeat_Segment)
            Arr_RemoveItems(Segments, Array.IndexOf(Segments, RSeg), 1)
        End Sub
        Public Sub RemoveSegment(ByVal RSegInd As Integer)
            Arr_RemoveItems(Segments, RSegInd, 1)
        End Sub

        ''' <summary>
        ''' Positions are one-based and inclusive, so Size for 10 to 20 is 11.
        ''' </summary>
        Public Class GBFeat_Segment
            Public StartPos As Integer
            Public EndPos As Integer

            Public Function Size() As Integer
                Return (EndPos - StartPos + 1)
            End Function

            Function Clone()
                Return Me.MemberwiseClone
            End Function
        End Class

        Public Function AddProperty(Optional ByVal AddProp As GBFeat_Property = Nothing)
            If IsNothing(Properties) Then
                ReDim Properties(0)
            Else
                ReDim Preserve Properties(UBound(Properties) + 1)
            End If
            Properties(UBound(Properties)) = New GBFeat_Property
            If Not IsNothing(AddProp) Then Properties(UBound(Properties)) = AddProp.Clone
            Return Properties(UBound(Properties))
        End Function
        ''' <summary>
        ''' First looks for a property whose Type equals the parent's FeatNameType. A Nothing
        ''' FeatNameType compares equal to "" in Visual Basic and skips that search. Otherwise the
        ''' first property with non-empty Text is used. If neither pass matches, the function ends
        ''' without a Return and yields Nothing.
        ''' </summary>
        Public Function IDProperty() As GBFeat_Property
            If Not IsNothing(Me.Properties) Then
                If Not ParentFile.FeatNameType = CStr("") Then
                    For Each X As GBFeat_Property In Me.Properties
                        If X.Type = ParentFile.FeatNameType Then
                            Return X
                        End If
                    Next X
                End If
                For Each X As GBFeat_Property In Me.Properties
                    If Not X.Text = CStr("") Then
                        Return X
                    End If
                Next X
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Only a property typed "SE_ID" counts; without one the result is "?".
        ''' </summary>
        Public Function GetID() As String
            If Not IsNothing(Me.Properties) Then
                For Each X As GBFeat_Property In Me.Properties
                    If X.Type = CStr("SE_ID") Then Return X.Text
                Next X
            End If
            Return "?"
        End Function
        ''' <summary>
        ''' Falls back to "No Data" when there is no ID property or its Type is empty. IDName below
        ''' applies the same rule to Text.
        ''' </summary>
        Public Function IDType() As String
            Dim TempFeatProp As GBFeat_Property
            TempFeatProp = Me.IDProperty
            If Not IsNothing(TempFeatProp) Then
                If Not TempFeatProp.Type = CStr("") Then Return TempFeatProp.Type
            End If
            Return "No Data"
        End Function
        Public Function IDName() As String
            Dim TempFeatProp As GBFeat_Property
            TempFeatProp = Me.IDProperty
            If Not IsNothing(TempFeatProp) Then
                If Not TempFeatProp.Text = CStr("") Then Return TempFeatProp.Text
            End If
            Return "No Data"
        End Function

        Public Class GBFeat_Property
            Public Type As String
            Public Text As String

            Function Clone()
                Return Me.MemberwiseClone
            End Function
        End Class

    End Class

End Class
