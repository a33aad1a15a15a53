Imports System.IO

''' <summary>
''' Holds one folded hairpin and draws it. Every tool call runs through a batch file in the RNAFold
''' folder next to the executable.
''' </summary>
Public Class RNAfoldStructure
    Public MyHP As Hairpin
    Public Sequence As String   'Sequence that has been folded
    Public FoldStr As String    'Standard RNAfold output
    Public PBox As PictureBox
    Public Struct As Bitmap
    ''' <summary>
    ''' After GetStructure this is a 2 by n array, with row 0 for x and row 1 for y, and one column
    ''' per nucleotide.
    ''' </summary>
    Public CoordArr   'Array of Coordinates for structure drawing
    Public PairArr    'Array of base pair associations, based on index of other coord. one index is nucleotide number in sequence

    ''' <summary>
    ''' PBox is kept and must be set, since its image is cleared here.
    ''' </summary>
    Public Sub Reset()          'Resets the variables and picture box
        MyHP = Nothing
        Sequence = Nothing
        FoldStr = Nothing
        Struct = Nothing
        CoordArr = Nothing
        PairArr = Nothing

        PBox.Image = Nothing
    End Sub

    Public Sub Get_StructOutput(Optional ByVal HP As Hairpin = Nothing)
        ' A hairpin with the same Name reuses the stored fold and is only redrawn. With no
        ' argument the current hairpin is redrawn, or everything is cleared when none is loaded.
        If Not IsNothing(HP) And Not IsNothing(MyHP) Then
            If MyHP.Name <> HP.Name Then
                MyHP = HP
                GetStructure()
            End If
        ElseIf Not IsNothing(HP) And IsNothing(MyHP) Then
            MyHP = HP
            GetStructure()
        ElseIf IsNothing(HP) And IsNothing(MyHP) Then
            Reset()
            Exit Sub
        End If

        Draw_MutStructure()
    End Sub

    Public Sub GetStructure()
        Dim TempDat

        Sequence = MyHP.Sequence
        TempDat = RNAFoldStruct(Sequence)
        If IsNothing(TempDat) Then
            FoldStr = Nothing
            CoordArr = Nothing
            PairArr = Nothing
            Exit Sub
        End If
        FoldStr = TempDat(0)
        CoordArr = TempDat(1)
        PairArr = TempDat(2)
    End Sub

    'Basic Structure draw sub for RNAfold
    Public Sub Draw_MutStructure()
        DrawStructure(CoordArr, PairArr, PBox)       'draw structure based on previous RNAfold output
    End Sub

    ''' <summary>
    ''' CoordArr and PairArr must come from RNAFoldStruct in that shape.
    ''' </summary>
    Public Sub DrawStructure(ByVal CoordArr, ByVal PairArr, ByVal PictBox, Optional ByVal HighNucs() = Nothing, Optional ByVal ScoreHighlights = True)    'Draw Structure base based on RNAfold output arrays
        Dim StoreBitMap As Bitmap
        Dim xOffset As Integer
        Dim yOffset As Integer
        Dim g As Graphics
        Dim xmin As Integer
        Dim xmax As Integer
        Dim ymin As Integer
        Dim ymax As Integer
        Dim Scalesize As Single
        Dim NtBrush As SolidBrush
        Dim NtPen As Pen
        Dim xDraw As Single
        Dim yDraw As Single
        Dim sfactorX As Single 'Scaling factor for drawing
        Dim sfactorY As Single 'Scaling factor for drawing
        Dim HighPen As Pen
        Dim PictHeight As Integer = PictBox.Height
        Dim PictWidth As Integer = PictBox.Width
        Dim newxmin As Integer
        Dim newymin As Integer
        Dim i As Integer


        'find coordinates range
        If PictHeight = 0 OrElse PictWidth = 0 Then
            PictBox.Image = Nothing
            Exit Sub
        End If

        If IsNothing(CoordArr) Or IsNothing(PairArr) Then
            PictBox.Image = Nothing
            Exit Sub
        End If

        xmin = CoordArr(0, 0)
        ymin = CoordArr(0, 0)
        xmax = CoordArr(1, 1)
        ymax = CoordArr(1, 1)


        ' After this loop xmin and ymin hold the largest and smallest x, and xmax and ymax hold
        ' the largest and smallest y. So newxmin and newymin below are the width and height of the
        ' drawing in the tool's units.
        For i = 0 To UBound(CoordArr, 2)
            If CoordArr(0, i) > xmin Then xmin = CoordArr(0, i)
            If CoordArr(0, i) < ymin Then ymin = CoordArr(0, i)
            If CoordArr(1, i) > xmax Then xmax = CoordArr(1, i)
            If CoordArr(1, i) < ymax Then ymax = CoordArr(1, i)
        Next

        newxmin = xmin - ymin 'Variables to determine the relative axis of the actual structures
        newymin = xmax - ymax

        'Get the correctly scaled data
        sfactorX = (PictBox.Width - 10) / newxmin
        sfactorY = (PictBox.Height - 10) / newymin


        ' The smaller factor is used for both axes so the shape keeps its proportions. For a 310
        ' by 110 box and spans of 100 by 50, the factors are 3 and 2, so Scalesize is 2.
        If sfactorX <= sfactorY Then
            Scalesize = sfactorX
        ElseIf sfactorX > sfactorY Then
            Scalesize = sfactorY

        End If

        ' This centres the scaled drawing along the axis with spare room. With the numbers above,
        ' xOffset is (300 - 200) / 2 = 50 and yOffset is 0, so the leftmost nucleotide lands at 5
        ' + 50 = 55 pixels.
        xOffset = (PictBox.Width - 10 - (newxmin * Scalesize)) / 2
        yOffset = (PictBox.Height - 10 - (newymin * Scalesize)) / 2

        For i = 0 To UBound(CoordArr, 2)
            xDraw = CoordArr(0, i) + Math.Abs(ymin)
            xDraw = (xDraw * Scalesize)
            yDraw = CoordArr(1, i) + Math.Abs(ymax)
            yDraw = (yDraw * Scalesize)

            ' Arrays are reference types, so ByVal passes the same array. The caller's CoordArr
            ' therefore holds pixel positions after this, not the tool's coordinates. From
            ' Draw_MutStructure that array is the class field.
            CoordArr(0, i) = (((CoordArr(0, i) - ymin) * Scalesize) + 5) + xOffset
            CoordArr(1, i) = (((CoordArr(1, i) - ymax) * Scalesize) + 5) + yOffset
        Next

        'Re-initialize the Drawing area
        StoreBitMap = New Bitmap(PictWidth, PictHeight)
        g = Graphics.FromImage(StoreBitMap)
        NtPen = New Pen(Color.Black, 1)
        HighPen = New Pen(Color.Red, 1)
        NtBrush = New SolidBrush(Color.Red)

        ' This stops one short of the last column because each step joins nucleotide i to i+1 to
        ' draw the backbone.
        For i = 0 To UBound(CoordArr, 2) - 1
            'Query the co-ordinates into seperate variables for exchange
            Dim point1X As Integer
            Dim point2X As Integer
            Dim point1Y As Integer
            Dim point2Y As Integer


            point1X = Math.Round(CoordArr(0, i), 0)
            point1Y = Math.Round(CoordArr(1, i), 0)

            point2X = Math.Round(CoordArr(0, i + 1), 0)
            point2Y = Math.Round(CoordArr(1, i + 1), 0)

            g.DrawLine(NtPen, point1X, point1Y, point2X, point2Y)

        Next

        'Draw base pairing lines these lines sometimes stick into the final point...

        For i = 0 To UBound(PairArr, 2)
            'Query the co-ordinates into seperate variables for exchange
            Dim point1X As Integer
            Dim point2X As Integer
            Dim point1Y As Integer
            Dim point2Y As Integer


            ' Pair entries are nucleotide numbers counted from 1, while CoordArr columns count
            ' from 0.
            point1X = Math.Round(CoordArr(0, PairArr(0, i) - 1), 0)
            point1Y = Math.Round(CoordArr(1, PairArr(0, i) - 1), 0)

            point2X = Math.Round(CoordArr(0, PairArr(1, i) - 1), 0)
            point2Y = Math.Round(CoordArr(1, PairArr(1, i) - 1), 0)


            'Draw the lines
            g.DrawLine(NtPen, point1X, point1Y, point2X, point2Y)
        Next

        If Not IsNothing(HighNucs) Then
            Dim xhighDraw As Integer
            Dim yhighDraw As Integer
            Dim Hbrush As SolidBrush
            Hbrush = New SolidBrush(Color.Red)

            For i = 0 To UBound(HighNucs, 1)
                ' HighNucs also holds nucleotide numbers counted from 1. Each one gets a 6-pixel
                ' dot centred on its point.
                xhighDraw = Math.Round(CoordArr(0, HighNucs(i) - 1), 0)
                yhighDraw = Math.Round(CoordArr(1, HighNucs(i) - 1), 0)
                g.FillEllipse(NtBrush, xhighDraw - 3, yhighDraw - 3, 6, 6)
            Next
            Hbrush.Dispose()
        End If

        g.Dispose()
        NtPen.Dispose()
        HighPen.Dispose()
        NtBrush.Dispose()

        Dim OldImage As Image = PictBox.Image
        PictBox.Image = StoreBitMap
        If Not IsNothing(OldImage) Then OldImage.Dispose()
    End Sub

    Function RNAFold(ByVal Seq)          'Executes RNAFold using Subprocess.Writes to a text file and reads the output and returns as a string, end of string = \r\n

        'RNAFold.exe -noLP <SeqFile.txt >FoldFile.txt

        Dim RNAFoldPath = System.IO.Path.Combine( _
            System.IO.Path.GetDirectoryName( _
            System.Windows.Forms.Application.ExecutablePath), "RNAFold")
        Dim ExecName = System.IO.Path.Combine(RNAFoldPath, "RNAfold.exe")
        Dim BatName = System.IO.Path.Combine(RNAFoldPath, "RF_Bat.bat")
        Dim SeqFileName = System.IO.Path.Combine(RNAFoldPath, "SeqFile.txt")
        Dim FoldFileName = System.IO.Path.Combine(RNAFoldPath, "FoldFile.txt")
        Dim LPult As Boolean = True

        Dim CurrentDir = CurDir()
        Dim FSW As StreamWriter
        Dim FSR As StreamReader

        Try
            'Check to see if the channel drive has been changed
            ChDrive(Mid(RNAFoldPath, 1, 1))
            ChDir(RNAFoldPath)

            'Delete all old data files
            Dim FileName As String
            ' Every file except executables in the folder is removed before and after each run,
            ' and all methods share the same fixed file names, so two runs must never overlap.
            For Each FileName In System.IO.Directory.GetFiles(RNAFoldPath)
                If System.IO.Path.GetExtension(FileName) <> ".exe" Then System.IO.File.Delete(FileName)
            Next

            'Write the Executable batch file
            Dim i As Integer
            Dim Result As String
            Dim Data()
            Dim FoldProc As System.Diagnostics.Process

            FSW = New StreamWriter(BatName, False)

            ' LPult is always True here, so the -noLP command is the one written.
            If LPult = True Then
                FSW.Write("Rnafold.exe -noLP 0<SeqFile.txt 1>FoldFile.txt")
            Else
                FSW.Write("Rnafold.exe <SeqFile.txt >FoldFile.txt")
            End If

            FSW.Close()

            'Write the Sequence to fold in Fasta format
            FSW = New StreamWriter(SeqFileName, False)
            If IsArray(Seq) Then
                For i = 0 To UBound(Seq, 1)
                    ' Each sequence is written without a trailing newline, so a line break is
                    ' added before every header after the first.
                    If i > 0 Then FSW.Write(vbCrLf)
                    FSW.WriteLine(">Seq" & (i + 1))
                    FSW.Write(Seq(i))
                Next
            Else
                FSW.WriteLine(">Seq1")
                FSW.Write(Seq)
            End If
            FSW.Close()

            'Execute the batch file and capture its output
            FoldProc = New System.Diagnostics.Process()
            FoldProc.StartInfo.FileName = BatName
            FoldProc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            FoldProc.Start()

            'wait for process to exit before continuing
            FoldProc.WaitForExit()

            'Read the results
            If Not File.Exists(FoldFileName) Then Exit Try

            FSR = New StreamReader(FoldFileName)
            If IsArray(Seq) Then
                ReDim Data(UBound(Seq, 1))
                Dim ReadCnt As Integer = 0
                For i = 0 To UBound(Seq, 1)
                    ' Each record in the output is a header, the sequence, then the structure line
                    ' with its energy. Only the third line is kept.
                    FSR.ReadLine()
                    FSR.ReadLine()
                    Data(i) = FSR.ReadLine()
                Next
                FSR.Close()
                RNAFold = Data
            Else
                FSR.ReadLine()
                FSR.ReadLine()
                Result = FSR.ReadLine()
                FSR.Close()
                RNAFold = Result
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
            Try
                'Try to close open files
                FSR.Close()
            Catch
            End Try
            Try
                FSW.Close()
            Catch
            End Try

            ' Any failure shows the message and returns Nothing. The directory restore and cleanup
            ' below still run.
            RNAFold = Nothing
        End Try

        Try
            'Check to see if the channel drive has been changed back and change the directory back
            ChDrive(Mid(CurrentDir, 1, 1))
            ChDir(CurrentDir)

            'Delete all RNAfold data files
            Dim FileName As String
            For Each FileName In System.IO.Directory.GetFiles(RNAFoldPath)
                If System.IO.Path.GetExtension(FileName) <> ".exe" Then System.IO.File.Delete(FileName)
            Next
        Catch ex As Exception
        End Try

    End Function

    Function RNAFoldStruct(ByVal Seq As String) As Object 'Basic Structure draw of RNAfold using Subprocess.Writes to a text file and reads the output and returns the fold string, coordinates and base pairs as an array.
        'RNAFold.exe -noLP <SeqFile.txt >FoldFile.txt

        Dim RNAFoldPath = System.IO.Path.Combine( _
            System.IO.Path.GetDirectoryName( _
            System.Windows.Forms.Application.ExecutablePath), "RNAFold")
        Dim ExecName = System.IO.Path.Combine(RNAFoldPath, "RNAfold.exe")
        Dim BatName = System.IO.Path.Combine(RNAFoldPath, "RF_Bat.bat")
        Dim SeqFileName = System.IO.Path.Combine(RNAFoldPath, "SeqFile.txt")
        Dim FoldFileName = System.IO.Path.Combine(RNAFoldPath, "FoldFile.txt")
        Dim PSFileName = System.IO.Path.Combine(RNAFoldPath, "Seq1_ss.ps")
        Dim LPult As Boolean = True

        Dim CurrentDir = CurDir()
        Dim FSW As StreamWriter
        Dim FSR As StreamReader
        Dim i As Integer
        Dim RNAFoldResult As String
        Dim AXYArr
        Dim PairArr
        Dim CoordStruct(,)
        Dim PairStruct(,)
        Dim Failed As Boolean = False

        Try
            Dim PSString As String
            Dim xmlAXY As String
            Dim xmlPair As String

            'Check to see if the channel drive has been changed
            ChDrive(Mid(RNAFoldPath, 1, 1))
            ChDir(RNAFoldPath)

            'Delete all old data files
            Dim FileName As String
            For Each FileName In System.IO.Directory.GetFiles(RNAFoldPath)
                If System.IO.Path.GetExtension(FileName) <> ".exe" Then System.IO.File.Delete(FileName)
            Next

            'Write the Executable batch file
            Dim FoldProc As System.Diagnostics.Process

            FSW = New StreamWriter(BatName, False)

            If LPult = True Then
                FSW.Write("Rnafold.exe -noLP 0<SeqFile.txt 1>FoldFile.txt")
            Else
                FSW.Write("Rnafold.exe <SeqFile.txt >FoldFile.txt")
            End If

            FSW.Close()

            'Write the Sequence to fold in Fasta format
            FSW = New StreamWriter(SeqFileName, False)
            ' The header name decides the name of the PostScript file the tool writes, so ">Seq1"
            ' must match the Seq1_ss.ps read below.
            FSW.WriteLine(">Seq1")
            FSW.Write(Seq)
            FSW.Close()

            'Execute the batch file and capture its output
            FoldProc = New System.Diagnostics.Process()
            FoldProc.StartInfo.FileName = BatName
            FoldProc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            FoldProc.Start()

            'wait for process to exit before continuing
            FoldProc.WaitForExit()

            'Read the results
            If Not File.Exists(FoldFileName) Then Failed = True : Exit Try
            FSR = New StreamReader(FoldFileName)
            FSR.ReadLine()
            FSR.ReadLine()
            RNAFoldResult = FSR.ReadLine()
            FSR.Close()

            'Read the PS File
            FSR = New StreamReader(PSFileName)
            PSString = FSR.ReadToEnd
            FSR.Close()


            'split off into the correct coordinates
            xmlAXY = Split(PSString, "/coor [" & vbCrLf)(1)
            xmlAXY = Split(xmlAXY, vbCrLf & "] def")(0)
            xmlPair = Split(PSString, "/pairs [" & vbCrLf)(1)
            xmlPair = Split(xmlPair, vbCrLf & "] def")(0)

            ' Each entry is now a bare "x y" or "i j" line, split on its single space below.
            xmlAXY = xmlAXY.Replace("[", "").Replace("]", "")
            xmlPair = xmlPair.Replace("[", "").Replace("]", "")

            AXYArr = Split(xmlAXY, vbCrLf)
            PairArr = Split(xmlPair, vbCrLf)

            ' Row 0 holds x and row 1 holds y for each nucleotide in sequence order. PairStruct
            ' rows hold the two nucleotide numbers, counted from 1, of each pair. Values stay as
            ' strings and are converted when DrawStructure computes with them.
            ReDim CoordStruct(1, UBound(AXYArr, 1))
            ReDim PairStruct(1, UBound(PairArr, 1))

            For i = 0 To UBound(AXYArr, 1)
                CoordStruct(0, i) = Split(AXYArr(i), " ")(0)
                CoordStruct(1, i) = Split(AXYArr(i), " ")(1)
            Next

            For i = 0 To UBound(PairArr, 1)
                PairStruct(0, i) = Split(PairArr(i), " ")(0)
                PairStruct(1, i) = Split(PairArr(i), " ")(1)
            Next

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & i)
            Try
                'Try to close open files
                FSR.Close()
            Catch
            End Try
            Try
                FSW.Close()
            Catch
            End Try

            RNAFoldStruct = Nothing
            Failed = True
        End Try

        Try
            'Check to see if the channel drive has been changed back and change the directory back
            ChDrive(Mid(CurrentDir, 1, 1))
            ChDir(CurrentDir)

            'Delete all RNAfold data files
            Dim FileName As String
            For Each FileName In System.IO.Directory.GetFiles(RNAFoldPath)
                If System.IO.Path.GetExtension(FileName) <> ".exe" Then System.IO.File.Delete(FileName)
            Next
        Catch ex As Exception
        End Try

        ' GetStructure relies on this order: fold line, coordinates, pairs.
        If Not Failed Then RNAFoldStruct = {RNAFoldResult, CoordStruct, PairStruct}

    End Function

    Function SubOptRNAFold(ByVal Seq, Optional ByVal EnergyRange = 1)          'Executes RNAsubopt using Subprocess.Writes to a text file and reads the output and returns as a string, end of string = \r\n

        'RNAsubopt.exe -e 2 -noLP <SeqFile.txt >Foldfile.txt

        Dim RNAFoldPath = System.IO.Path.Combine( _
            System.IO.Path.GetDirectoryName( _
            System.Windows.Forms.Application.ExecutablePath), "RNAFold")
        Dim ExecName = System.IO.Path.Combine(RNAFoldPath, "RNAfold.exe")
        Dim BatName = System.IO.Path.Combine(RNAFoldPath, "RF_Bat.bat")
        Dim SeqFileName = System.IO.Path.Combine(RNAFoldPath, "SeqFile.txt")
        Dim FoldFileName = System.IO.Path.Combine(RNAFoldPath, "FoldFile.txt")
        Dim LPult As Boolean = True

        Dim CurrentDir = CurDir()
        Dim FSW As StreamWriter
        Dim FSR As StreamReader

        Try
            'Check to see if the channel drive has been changed
            ChDrive(Mid(RNAFoldPath, 1, 1))
            ChDir(RNAFoldPath)

            'Delete all old data files
            Dim FileName As String
            For Each FileName In System.IO.Directory.GetFiles(RNAFoldPath)
                If System.IO.Path.GetExtension(FileName) <> ".exe" Then System.IO.File.Delete(FileName)
            Next

            'Write the Executable batch file
            Dim i As Integer
            Dim Data()
            Dim FoldProc As System.Diagnostics.Process
            Dim LineRead
            Dim LineAdd

            FSW = New StreamWriter(BatName, False)

            If LPult = True Then
                'RNAsubopt.exe -e 2 -noLP <SeqFile.txt >Foldfile.txt
                FSW.Write("RNAsubopt.exe -e " & Val(EnergyRange) & " -noLP 0<SeqFile.txt 1>FoldFile.txt")
            Else
                FSW.Write("RNAsubopt.exe -e " & Val(EnergyRange) & " 0<SeqFile.txt 1>FoldFile.txt")

            End If

            FSW.Close()

            'Write the Sequence to fold in Fasta format
            FSW = New StreamWriter(SeqFileName, False)
            If IsArray(Seq) Then
                For i = 0 To UBound(Seq, 1)
                    If i > 0 Then FSW.Write(vbCrLf)
                    FSW.WriteLine(">Seq" & (i + 1))
                    FSW.Write(Seq(i))
                Next
            Else
                FSW.WriteLine(">Seq1")
                FSW.Write(Seq)
            End If
            FSW.Close()

            'Execute the batch file and capture its output
            FoldProc = New System.Diagnostics.Process()
            FoldProc.StartInfo.FileName = BatName
            FoldProc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            FoldProc.Start()

            'wait for process to exit before continuing
            FoldProc.WaitForExit()

            'Read the results
            If Not File.Exists(FoldFileName) Then Exit Try

            FSR = New StreamReader(FoldFileName)
            If IsArray(Seq) Then
                ReDim Data(UBound(Seq, 1))
                Dim ReadCnt As Integer = 0
                For i = 0 To UBound(Seq, 1)
                    ' LineRead carries over the header that ended the previous record's inner
                    ' loop, so for every record after the first this scan exits at once. For the
                    ' first record it reads up to the first header.
                    Do
                        If Mid(LineRead, 1, 1) = ">" Then
                            Exit Do
                        End If
                        LineRead = FSR.ReadLine()
                        ' Running out of output leaves the remaining Data entries as Nothing.
                        If IsNothing(LineRead) Then Exit For
                    Loop
                    ' This skips the sequence line. The first structure line starts the result,
                    ' and later lines are appended with CRLF until the next header or the end of
                    ' the file.
                    LineRead = FSR.ReadLine()
                    LineAdd = FSR.ReadLine()
                    Do
                        LineRead = FSR.ReadLine()
                        If Mid(LineRead, 1, 1) = ">" Then
                            Exit Do
                        End If
                        If IsNothing(LineRead) Then Exit Do
                        LineAdd = LineAdd & (vbCrLf & LineRead)
                    Loop
                    Data(i) = LineAdd
                Next

                FSR.Close()
                SubOptRNAFold = Data
            Else
                ' A single record has the same layout: header, sequence, then all structure lines
                ' to the end.
                FSR.ReadLine()
                FSR.ReadLine()
                LineAdd = FSR.ReadLine()
                Do
                    LineRead = FSR.ReadLine()
                    If Mid(LineRead, 1, 1) = ">" Then
                        Exit Do
                    End If
                    If IsNothing(LineRead) Then Exit Do
                    LineAdd = LineAdd & (vbCrLf & LineRead)
                Loop
                FSR.Close()
                SubOptRNAFold = LineAdd
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
            Try
                'Try to close open files
                FSR.Close()
            Catch
            End Try
            Try
                FSW.Close()
            Catch
            End Try

            SubOptRNAFold = Nothing
        End Try

        Try
            'Check to see if the channel drive has been changed back and change the directory back
            ChDrive(Mid(CurrentDir, 1, 1))
            ChDir(CurrentDir)

            'Delete all RNAfold data files
            Dim FileName As String
            For Each FileName In System.IO.Directory.GetFiles(RNAFoldPath)
                If System.IO.Path.GetExtension(FileName) <> ".exe" Then System.IO.File.Delete(FileName)
            Next
        Catch ex As Exception
        End Try

    End Function

    Function RNAFoldEnergy(ByVal SeqFoldStr) 'Executes RNAfold ENERGY Structure using Subprocess.Writes to a text file and reads the output and returns as a string, end of string = \r\n

        'RNAFold.exe -noLP <SeqFile.txt >FoldFile.txt

        Dim RNAFoldPath = System.IO.Path.Combine( _
            System.IO.Path.GetDirectoryName( _
            System.Windows.Forms.Application.ExecutablePath), "RNAFold")
        Dim ExecName = System.IO.Path.Combine(RNAFoldPath, "RNAfold.exe")
        Dim BatName = System.IO.Path.Combine(RNAFoldPath, "RF_Bat.bat")
        Dim SeqFileName = System.IO.Path.Combine(RNAFoldPath, "SeqFile.txt")
        Dim FoldFileName = System.IO.Path.Combine(RNAFoldPath, "FoldFile.txt")
        Dim LPult As Boolean = True

        Dim CurrentDir = CurDir()
        Dim FSW As StreamWriter
        Dim FSR As StreamReader

        Try
            'Check to see if the channel drive has been changed
            ChDrive(Mid(RNAFoldPath, 1, 1))
            ChDir(RNAFoldPath)

            'Delete all old data files
            Dim FileName As String
            For Each FileName In System.IO.Directory.GetFiles(RNAFoldPath)
                If System.IO.Path.GetExtension(FileName) <> ".exe" Then System.IO.File.Delete(FileName)
            Next

            'Write the Executable batch file
            Dim i As Integer
            Dim Data()
            Dim FoldProc As System.Diagnostics.Process
            Dim LineRead
            Dim EnergyLine
            Dim Energy

            FSW = New StreamWriter(BatName, False)
            'RNAeval.exe -noLP <Eval.fa >EvalOutput
            FSW.Write("RNAeval.exe <SeqFile.txt >FoldFile.txt")

            FSW.Close()

            'Write the Sequence to fold in Fasta format
            FSW = New StreamWriter(SeqFileName, False)
            ' For RNAeval each item must already hold the sequence and its dot-bracket structure
            ' on separate lines.
            If IsArray(SeqFoldStr) Then
                For i = 0 To UBound(SeqFoldStr, 1)
                    If i > 0 Then FSW.Write(vbCrLf)
                    FSW.WriteLine(">Seq" & (i + 1))
                    FSW.Write(SeqFoldStr(i))
                Next
            Else
                FSW.WriteLine(">Seq1")
                FSW.Write(SeqFoldStr)
            End If
            FSW.Close()

            'Execute the batch file and capture its output
            FoldProc = New System.Diagnostics.Process()
            FoldProc.StartInfo.FileName = BatName
            FoldProc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            FoldProc.Start()

            'wait for process to exit before continuing
            FoldProc.WaitForExit()

            'Read the results
            If Not File.Exists(FoldFileName) Then Exit Try

            FSR = New StreamReader(FoldFileName)
            If IsArray(SeqFoldStr) Then
                ReDim Data(UBound(SeqFoldStr, 1))
                Dim ReadCnt As Integer = 0
                For i = 0 To UBound(SeqFoldStr, 1)
                    Do
                        If Mid(LineRead, 1, 1) = ">" Then
                            Exit Do
                        End If
                        LineRead = FSR.ReadLine()
                        If IsNothing(LineRead) Then Exit For
                    Loop
                    LineRead = FSR.ReadLine()
                    EnergyLine = FSR.ReadLine()
                    Energy = Val(Split(Split(EnergyLine, " (")(1), ")")(0))
                    Data(i) = Energy
                Next

                FSR.Close()
                RNAFoldEnergy = Data
            Else
                FSR.ReadLine()
                FSR.ReadLine()
                EnergyLine = FSR.ReadLine()
                ' Dot-bracket text has no spaces, so the first " (" starts the energy. For
                ' "((...)) ( -1.20)" this gives " -1.20)", then " -1.20", and Val returns -1.2.
                Energy = Split(EnergyLine, " (")(1)
                Energy = Split(Energy, ")")(0)
                Energy = Val(Energy)
                FSR.Close()
                RNAFoldEnergy = Energy
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Try
                'Try to close open files
                FSR.Close()
            Catch
            End Try
            Try
                FSW.Close()
            Catch
            End Try

            RNAFoldEnergy = Nothing
        End Try

        Try
            'Check to see if the channel drive has been changed back and change the directory back
            ChDrive(Mid(CurrentDir, 1, 1))
            ChDir(CurrentDir)

            'Delete all RNAfold data files
            Dim FileName As String
            For Each FileName In System.IO.Directory.GetFiles(RNAFoldPath)
                If System.IO.Path.GetExtension(FileName) <> ".exe" Then System.IO.File.Delete(FileName)
            Next
        Catch ex As Exception
        End Try

    End Function

End Class
