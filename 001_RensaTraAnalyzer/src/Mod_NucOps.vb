' Nucleotide sequence utilities: GC percentage, DNA/RNA letter conversion, interval overlap,
' cleaning of sequence text to IUPAC letters, complement and reverse complement, and two file
' readers. ReadSeqFile detects FASTA, GenBank or plain files from the first line, walks GenBank
' header, reference and feature blocks through label jumps, then collects the sequence into a
' GenBankFile. SeqFile_Extract only streams the cleaned sequence to another file. Both readers
' pass each sequence line through CheckSeq, and RevCompSeq chains CompSeq and RevSeq.
Imports System

Module Mod_NucOps


    Function PercGC(ByVal SeqStr As String) As Object
        SeqStr = UCase(RNAtoDNA((SeqStr)))
        ' After U becomes T and the text is uppercased, every letter other than A and T counts as
        ' G/C, so codes such as N raise the value. For GATTACA the remainder GC gives 100*2/7 =
        ' 28.57, rounded to 29; Math.Round uses banker's rounding, so 12.5 becomes 12.
        PercGC = Math.Round(100 * (Len(SeqStr.Replace("A", "").Replace("T", "")) / Len(SeqStr)), 0)
    End Function

    Function DNAtoRNA(ByVal SeqStr As String)
        SeqStr = Replace(SeqStr, "t", "u")
        SeqStr = Replace(SeqStr, "T", "U")
        DNAtoRNA = SeqStr
    End Function
    Function RNAtoDNA(ByVal SeqStr As String)
        ' Unlike DNAtoRNA, lowercase u becomes uppercase T, so case is not kept for these letters.
        SeqStr = Replace(SeqStr, "u", "T")
        SeqStr = Replace(SeqStr, "U", "T")
        RNAtoDNA = SeqStr
    End Function

    ''' <summary>
    ''' Counts positions of the inclusive range Start1..End1 that also lie in Start2..End2 by
    ''' cutting off the part before Start2 and after End2, clamped at zero. For 10..20 and 15..30:
    ''' 11 - 5 - 0 = 6 (positions 15 to 20); for 10..20 and 25..30, 11 - 15 is negative and gives 0.
    ''' </summary>
    Function CalcOverlap(ByVal Start1, ByVal End1, ByVal Start2, ByVal End2)
        Dim SeqLen, StartDiff, EndDiff, OverLen
        SeqLen = End1 - Start1 + 1
        StartDiff = Start2 - Start1 : If StartDiff < 0 Then StartDiff = 0
        EndDiff = End1 - End2 : If EndDiff < 0 Then EndDiff = 0
        OverLen = SeqLen - StartDiff - EndDiff : If OverLen < 0 Then OverLen = 0
        CalcOverlap = OverLen
    End Function

    ''' <summary>
    ''' FASTA and plain files only fill FilePath and Sequence of the returned GenBankFile; a GenBank
    ''' file that ends before an ORIGIN line reaches the end label and returns Nothing.
    ''' </summary>
    Function ReadSeqFile(ByVal SeqInFilePath As String)
        Dim SR As IO.StreamReader
        Dim CLine As String
        Dim CInd, LastInd, SeqStr As String
        Dim FirstInd As Integer
        Dim GBFile As GenBankFile
        Dim GBRef As GenBankFile.GenBankReference ' Reference block
        Dim GBFeat As GenBankFile.GenBankFeature ' Feature block
        Dim GBBlock As Object
        Dim RunInd, RunInd1, RunBlockInd, RunBlockInd1 As Integer
        Dim [CType], CName
        Dim NucNum, PrevSeqLen As Integer
        Dim SeqArr As Object
        Dim SeqInFileType
        Dim ValC, FullSeqStr As String
        Dim SeqBlockStartInd As Integer

        GBFile = New GenBankFile : GBFile.FilePath = SeqInFilePath

        PrevSeqLen = 0
        SR = New IO.StreamReader(SeqInFilePath)
        CLine = SR.ReadLine

        If Left(CLine, 1) = ">" Then
            SeqInFileType = "FASTA"
            CLine = SR.ReadLine
            GoTo ReadSeqFile_Label10
        ElseIf Left(CLine, 5) = "LOCUS" Then
            SeqInFileType = "GenBank"
        Else
            SeqInFileType = "NucFile"
            GoTo ReadSeqFile_Label10
        End If
        ' Reads space-separated tokens of the LOCUS line from column 6: token 0 is the name, 1 the
        ' length, 3 the molecule type, 4 the conformation, 6 the date; 2 and 5 are ignored.
        ' FirstInd keeps the column before the name and is the indent width given to
        ' Read_GenBankBlock.
        RunInd1 = 0
        For RunInd = 6 To Len(CLine)
            If Mid(CLine, RunInd, 1) <> " " Then
                ValC = "" : If RunInd1 = 0 Then FirstInd = RunInd - 1
                Do While Mid(CLine, RunInd, 1) <> " " AndAlso RunInd <= Len(CLine)
                    ValC &= Mid(CLine, RunInd, 1) : RunInd += 1
                Loop
                If RunInd1 = 0 Then
                    GBFile.LocusName = ValC
                ElseIf RunInd1 = 1 Then
                    NucNum = Val(ValC)
                ElseIf RunInd1 = 3 Then
                    GBFile.SeqType = ValC
                ElseIf RunInd1 = 4 Then
                    GBFile.Conformation = ValC
                ElseIf RunInd1 = 6 Then
                    GBFile.GBDate = ValC
                End If
                RunInd1 += 1
            End If
        Next
        CLine = SR.ReadLine
        Do While CLine IsNot Nothing AndAlso Left(CLine, 6) <> "ORIGIN"
            ' Read_GenBankBlock returns the keyword, the block value and the first line after the
            ' block, which becomes the next CLine.
            GBBlock = Read_GenBankBlock(SR, FirstInd, CLine)
            Select Case GBBlock(0)
                Case "DEFINITION" : GBFile.Definition = GBBlock(1)
                Case "ACCESSION" : GBFile.Accession = GBBlock(1)
                Case "VERSION" : GBFile.Version = GBBlock(1)
                Case "KEYWORDS" : GBFile.Keywords = GBBlock(1)
                Case "SOURCE" : GBFile.Source = GBBlock(1)
                Case "ORGANISM" : GBFile.Organism = GBBlock(1)
                Case "REFERENCE"
                    GBRef = GBFile.AddReference(Nothing)
                    GBRef.Name = GBBlock(1)
                    CLine = GBBlock(2)
                    ' Reference sub-blocks are indented, so they are read until a line no longer
                    ' starts with a space.
                    Do While Left(CLine, 1) = " "
                        GBBlock = Read_GenBankBlock(SR, FirstInd, CLine)
                        Select Case GBBlock(0)
                            Case "TITLE" : GBRef.Title = GBBlock(1)
                            Case "AUTHORS" : GBRef.Authors = GBBlock(1)
                            Case "JOURNAL" : GBRef.Journal = GBBlock(1)
                            Case "MEDLINE" : GBRef.Medline = GBBlock(1)
                            Case "PUBMED" : GBRef.PubMed = GBBlock(1)
                        End Select
                        CLine = GBBlock(2)
                    Loop
                Case "COMMENT"
                    GBFile.AddComment(GBBlock(1))
                Case "FEATURES"
                    GoTo ReadSeqFile_Label5
                Case "ORIGIN"
                    GoTo ReadSeqFile_Label5
            End Select
            CLine = GBBlock(2)
        Loop
        GoTo ReadSeqFile_Label5
ReadSeqFile_Label4:
        ' Feature entries use another indent: FirstInd becomes the column before the
        ' Location/Qualifiers header, and Read_GenBankFeature returns the feature, or Nothing,
        ' plus the following line.
        If UCase(Left(CLine, 8)) = "FEATURES" Then
            FirstInd = InStr(UCase(CLine), UCase("Location/Qualifiers")) - 1
            CLine = SR.ReadLine
            Do While CLine IsNot Nothing
                If Left(CLine, 6) = "ORIGIN" Then GoTo ReadSeqFile_Label7
                GBBlock = Read_GenBankFeature(SR, FirstInd, CLine)
                If Not IsNothing(GBBlock(0)) Then
                    [CType] = GBBlock(0).type
                    GBFile.AddFeature(GBBlock(0))
                End If
                CLine = GBBlock(1)
            Loop
        ElseIf Left(CLine, 6) = "ORIGIN" Then
            GoTo ReadSeqFile_Label7
        End If
        CLine = SR.ReadLine
ReadSeqFile_Label5:
        If CLine IsNot Nothing Then GoTo ReadSeqFile_Label4
        GoTo ReadSeqFile_Label7
' Labels 6 and 7 skip remaining blocks until ORIGIN; labels 8 and 9 then move to the line after
' ORIGIN.
ReadSeqFile_Label6:
        GBBlock = Read_GenBankBlock(SR, FirstInd, CLine)
        CLine = GBBlock(2)
ReadSeqFile_Label7:
        If CLine IsNot Nothing Then
            If UCase(Left(CLine, 6)) <> "ORIGIN" Then GoTo ReadSeqFile_Label6
        End If
        GoTo ReadSeqFile_Label8
ReadSeqFile_Label9:
        If CLine Is Nothing Then GoTo ReadSeqFile_LabelEND
        If Left(CLine, 6) = "ORIGIN" Then
            CLine = SR.ReadLine
            GoTo ReadSeqFile_Label10
        Else
            CLine = SR.ReadLine
        End If
ReadSeqFile_Label8:
        If CLine IsNot Nothing Then GoTo ReadSeqFile_Label9
ReadSeqFile_Label10:
        ' Lines are joined until the // terminator; RunInd totals characters CheckSeq discarded,
        ' such as position numbers.
        RunInd = 0
        Do While CLine IsNot Nothing
            If CLine = "//" Then Exit Do
            SeqArr = CheckSeq(CLine, True)
            FullSeqStr &= SeqArr(0)
            PrevSeqLen += Len(FullSeqStr)
            RunInd += SeqArr(1)
            CLine = SR.ReadLine
        Loop

        GBFile.Sequence = FullSeqStr

        'ponekad brojka od 'NucNum' odstupa za malu vrijednost (2-3 nukleotida)
        If SeqInFileType = "GenBank" AndAlso GBFile.SeqSize <> NucNum Then MsgBox("sasadsadds")

        SR.Close()
        Return GBFile

ReadSeqFile_LabelEND:
        SR.Close()
    End Function

    ''' <summary>
    ''' Strips CR, LF, tab and space, then every character Chr gives for codes 0 to 255 that is not
    ''' an IUPAC letter, returning {cleaned text, discarded count}. The count is taken after
    ''' whitespace removal: "  1 gatc ttag" becomes 1gatcttag (9), then gatcttag (8), so the count
    ''' is 1.
    ''' </summary>
    Function CheckSeq(ByVal InpSeq As String, ByVal ReplNucs As Boolean)
        Dim CLen, CInd As Integer, SeqArr As Object()
        Dim AllowChars As String, QChar As String
        InpSeq = Replace(InpSeq, ChrW(13), "")
        InpSeq = Replace(InpSeq, ChrW(10), "")
        InpSeq = Replace(InpSeq, ChrW(9), "")
        InpSeq = Replace(InpSeq, " ", "")
        CLen = Len(InpSeq)

        AllowChars = "GATCURYMKSWHBVDNgatcurymkswhbvdn"

        For CInd = 0 To 255
            QChar = Chr(CInd)
            If InStr(AllowChars, QChar) = 0 Then
                InpSeq = Replace(InpSeq, QChar, "")
            End If
        Next
        CLen = CLen - Len(InpSeq)
        SeqArr = {InpSeq, CLen}
        CheckSeq = SeqArr
    End Function

    Function RevSeq(ByVal Seq As String)
        Dim RSeq
        RSeq = StrReverse(Seq)
        RevSeq = RSeq
    End Function

    ''' <summary>
    ''' Complements through placeholder symbols, because replacing A with T and then T with A would
    ''' turn every original A back into A. Each letter of GATCURYMKSWHBVDN becomes the symbol at its
    ''' position in ComplOld, then that symbol becomes the letter at the same position in
    ''' CTAGAYRKMSWDVBHN: G goes to + then C, and U becomes A. Lowercase repeats this with the same
    ''' symbols.
    ''' </summary>
    Function CompSeq(ByVal Seq As String)
        Dim CSeq
        Dim ComplOld, ComplNew, ComplNew1 As String
        Dim ComplOldC, ComplNewC
        Dim S1, S2 As String
        Dim RunInd As Integer

        CSeq = Seq

        ComplOld = "+=<>()*&^%$#@!?;"

        ComplNew = "GATCURYMKSWHBVDN"
        ComplNew1 = "CTAGAYRKMSWDVBHN"

        For RunInd = 1 To Len(ComplNew)
            ComplOldC = Mid(ComplNew, RunInd, 1)
            ComplNewC = Mid(ComplOld, RunInd, 1)
            CSeq = Replace(CSeq, ComplOldC, ComplNewC)
        Next
        For RunInd = 1 To Len(ComplNew)
            ComplOldC = Mid(ComplOld, RunInd, 1)
            ComplNewC = Mid(ComplNew1, RunInd, 1)
            CSeq = Replace(CSeq, ComplOldC, ComplNewC)
        Next
        S1 = "gatcurymkswhbvdn" : S2 = "ctagayrkmswdvbhn"
        For RunInd = 1 To Len(S1)
            ComplOldC = Mid(S1, RunInd, 1)
            ComplNewC = Mid(ComplOld, RunInd, 1)
            CSeq = Replace(CSeq, ComplOldC, ComplNewC)
        Next
        For RunInd = 1 To Len(S1)
            ComplOldC = Mid(ComplOld, RunInd, 1)
            ComplNewC = Mid(S2, RunInd, 1)
            CSeq = Replace(CSeq, ComplOldC, ComplNewC)
        Next
        Return CSeq
    End Function

    Function RevCompSeq(ByVal Seq As String)
        Dim RCSeq
        ' Complement first, then reverse: AAGC becomes TTCG, then GCTT.
        RCSeq = RevSeq((CompSeq(Seq)))
        Return RCSeq
    End Function

    ''' <summary>
    ''' Writes the uppercased cleaned sequence to SeqOutFilePath and returns {characters written,
    ''' characters discarded, detected type}. For FASTA only the first record is copied, since
    ''' reading stops at the next &gt; line.
    ''' </summary>
    Function SeqFile_Extract(ByVal SeqInFilePath As String, ByVal SeqOutFilePath As String)
        Dim SR As IO.StreamReader
        Dim SW As IO.StreamWriter
        Dim CLine As String
        Dim CInd, FirstInd, LastInd, SeqStr As String
        Dim Fil1, FilID, SeqLen As Integer
        Dim ComplOld, ComplNew As String
        Dim PrevSeqLen As Integer
        Dim SeqArr As Object, RetArr As Object()
        Dim SeqInFileType
        Dim FullSeqStr, ValC As String

        PrevSeqLen = 0
        SR = New IO.StreamReader(SeqInFilePath)
        ' CLine starts as Nothing, which VB compares equal to "", so this loop runs and skips
        ' leading empty lines; a file of only empty lines returns Nothing.
        Do While CLine = ""
            CLine = SR.ReadLine
            If IsNothing(CLine) Then
                GoTo SeqFile_Extract_LabelEND
            End If
        Loop
        If Left(CLine, 1) = ">" Then
            SeqInFileType = "FASTA"
            CLine = SR.ReadLine
        ElseIf Left(CLine, 5) = "LOCUS" Then
            SeqInFileType = "GenBank"
            ' Without an ORIGIN line no output file is created and Nothing is returned.
            Do While CLine IsNot Nothing
                CLine = SR.ReadLine
                If CLine Is Nothing Then GoTo SeqFile_Extract_LabelEND
                If Left(CLine, 6) = "ORIGIN" Then
                    CLine = SR.ReadLine
                    Exit Do
                End If
            Loop
        Else
            SeqInFileType = "NucFile"
        End If

        SW = New IO.StreamWriter(SeqOutFilePath, False)
        SeqLen = 0

        Do While CLine IsNot Nothing
            If CLine = "//" OrElse Left(CLine, 1) = ">" Then Exit Do
            SeqArr = CheckSeq(CLine, True)
            SeqStr = SeqArr(0)

            PrevSeqLen += Len(SeqStr)
            SeqLen += SeqArr(1)
            SW.Write(UCase(SeqStr))


            CLine = SR.ReadLine
        Loop


        SR.Close() : SW.Close()
        RetArr = {PrevSeqLen, SeqLen, SeqInFileType}
        SeqFile_Extract = RetArr

SeqFile_Extract_LabelEND:
        SR.Close()
    End Function

End Module
