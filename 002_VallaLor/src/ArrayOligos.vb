' Builds shuffled or mismatched versions of oligo sequences, and writes test GPR array result
' files. ScrambleOligo draws positions through GetRandomNumber, so all random choices in this
' module come from the one shared objRandom generator. GPRTest copies a chosen GPR file to a new
' file, putting names read in order from a tab-separated text file into successive probe rows.
' GPRHeader returns fixed header text whose last line is the same column-title line that GPRTest
' treats as the end of the header.
Imports System.IO

Public Module ArrayOligos

  ''' <summary>
  ''' Seeded from the clock ticks; taking the value Mod Integer.MaxValue keeps the seed within
  ''' Integer range so CInt cannot overflow.
  ''' </summary>
  Public objRandom As New Random(CInt(Date.Now.Ticks Mod Integer.MaxValue))

  ''' <summary>
  ''' Returns a random permutation of the input's characters, and an empty string for empty input.
  ''' Each pass picks a 1-based position, appends that character and removes it, so every character
  ''' is used exactly once. For example, "ACG" with draws 2 then 1 then 1 gives "C", then "A", then
  ''' "G", which is "CAG".
  ''' </summary>
  Function ScrambleOligo(AnOligo As String) As String

    Dim strNew As String
    Dim RandomOne As Integer

    strNew = ""

    Do Until AnOligo = ""

      RandomOne = GetRandomNumber(1, Len(AnOligo))

      strNew = strNew & Mid(AnOligo, RandomOne, 1)

      ' Remove is 0-based while Mid and the random draw are 1-based, hence RandomOne - 1.
      AnOligo = AnOligo.Remove(RandomOne - 1, 1)

    Loop

    Return strNew

  End Function

  ''' <summary>
  ''' Returns a value between Low and High inclusive; when High is less than Low, it always returns
  ''' Low.
  ''' </summary>
  Function GetRandomNumber(Optional Low As Integer = 1, Optional High As Integer = 100) As Integer

    If High < Low Then High = Low

    ' Random.Next excludes its upper bound, so High + 1 makes High itself a possible result.
    Return objRandom.Next(Low, High + 1)

  End Function

  ''' <summary>
  ''' Replaces every MismatchDistance-th character with the lowercase result of
  ''' Mod_NucOps.RevCompSeq for that character. The input is first upper-cased, so only the changed
  ''' positions are lowercase in the result.
  ''' </summary>
  Public Function MismatchOligo(AnOligo As String, MismatchDistance As Integer, _
                                Optional StartFromEnd As Boolean = False) As String

    Dim i As Integer
    Dim TempChar As String
    Dim TempNuc As String
    AnOligo = AnOligo.ToUpper
    If StartFromEnd = True Then
      ' Counting from the end, with length 10 and distance 3 the positions are 8, 5 and 2, which
      ' are the 3rd, 6th and 9th characters from the end.
      For i = Len(AnOligo) - MismatchDistance + 1 To 1 Step -MismatchDistance
        TempNuc = Mid(AnOligo, i, 1)
        TempChar = Mod_NucOps.RevCompSeq(TempNuc).ToLower
        Mid(AnOligo, i, 1) = TempChar
      Next
    Else
      ' Counting from the start, with length 10 and distance 3 the positions are 3, 6 and 9.
      For i = MismatchDistance To Len(AnOligo) Step MismatchDistance
        TempNuc = Mid(AnOligo, i, 1)
        TempChar = Mod_NucOps.RevCompSeq(TempNuc).ToLower
        Mid(AnOligo, i, 1) = TempChar
      Next
    End If

    Return AnOligo

  End Function
  ''' <summary>
  ''' Asks in turn for a names text file, a source GPR file and an output path, and returns without
  ''' writing anything if any dialog is cancelled.
  ''' </summary>
  Public Sub GPRTest()
    Dim oD As New OpenFileDialog
    Dim oS As New SaveFileDialog
    oD.Filter = "Text Files (*.txt)|*.txt"
    Dim rslt = oD.ShowDialog
    If rslt = Windows.Forms.DialogResult.Cancel Then Return
    Dim filetextintext = oD.FileName
    oD.Filter = "GPR Files (*.gpr)|*.gpr"
    rslt = oD.ShowDialog
    If rslt = Windows.Forms.DialogResult.Cancel Then Return
    Dim FileGPR = oD.FileName
    ' The default output name is the GPR file's own name with "_TEST.gpr" added, in the same
    ' folder.
    Dim FileNew = Path.Combine(Path.GetDirectoryName(FileGPR), Path.GetFileNameWithoutExtension(FileGPR) & "_TEST.gpr")
    oS.FileName = FileNew
    rslt = oS.ShowDialog
    If rslt = Windows.Forms.DialogResult.Cancel Then Return
    FileNew = oS.FileName
    'Adapting to GPR format

    Dim streamread = New StreamReader(filetextintext)
    Dim streamGPR = New StreamReader(FileGPR)
    Dim streamwrite = New StreamWriter(FileNew)
    Dim lineGPR As String
    Dim nextline As String
    Dim currentline As String
    Dim resultarray() As String
    Dim idxstart As Integer
    Dim idxend As Integer
    Dim newlength As Integer
    ' Copies header lines through the "Block"/"Column" title line, so the later loops only see
    ' data rows.
    Do
      If streamGPR.EndOfStream Then Exit Do
      lineGPR = streamGPR.ReadLine
      streamwrite.WriteLine(lineGPR)
      If lineGPR.StartsWith("""Block""" & Chr(9) & """Column""") Then
        Exit Do
      Else : End If
    Loop

    Do
      If streamread.EndOfStream Then Exit Do
      currentline = streamread.ReadLine
      resultarray = Split(currentline, Chr(9))
      nextline = resultarray(0)
      ' A line whose first field is empty is skipped and uses up no GPR row.
      If nextline = "" Then

      Else
        ' Copies GPR rows unchanged until one has a field starting with "OF", or failing that
        ' "OR", and renames only that row.
        Do
          If streamGPR.EndOfStream Then Exit Do
          lineGPR = streamGPR.ReadLine
          idxstart = lineGPR.IndexOf(Chr(9) & """OF")
          If idxstart < 0 Then
            idxstart = lineGPR.IndexOf(Chr(9) & """OR")
          End If
          If idxstart >= 0 Then
            ' Moves from the tab to the opening quote. For a row like tab"OF12"tab, the text is
            ' kept through the opening quote, the new name is inserted, and the text resumes at
            ' the closing quote, giving "newname".
            idxstart += 1
            idxend = lineGPR.IndexOf("""" & Chr(9), idxstart + 1)
            newlength = idxend - idxstart + 1
            lineGPR = lineGPR.Substring(0, idxstart + 1) & nextline & lineGPR.Substring(idxend)
            streamwrite.WriteLine(lineGPR)
            Exit Do
          Else
            streamwrite.WriteLine(lineGPR)
          End If
        Loop

      End If

    Loop
    ' Copies all remaining GPR rows unchanged, including rows left over after the names ran out.
    Do
      If streamGPR.EndOfStream Then Exit Do
      lineGPR = streamGPR.ReadLine
      streamwrite.WriteLine(lineGPR)
    Loop

    streamread.Close()
    streamGPR.Close()
    streamwrite.Close()

  End Sub

  ''' <summary>
  ''' The returned text ends with the same "Block"/"Column" title line that GPRTest looks for when
  ''' it scans the header.
  ''' </summary>
  Public Function GPRHeader() As String
    Dim str As String
    str = "ATF" & vbTab & "1.0" & vbNewLine & _
    "30" & vbTab & "56    " & vbNewLine & _
    """Type=GenePix Results 3""" & vbNewLine & _
    """DateTime=2005/10/05 18:30:06""" & vbNewLine & _
    """Settings=""" & vbNewLine & _
    """GalFile=C:\Documents and Settings\Example User\Desktop\Sam_desktop_Rensatra_mess\EBVArray01\NF_EBV_rensaTra01.gal""" & vbNewLine & _
    """PixelSize=5""" & vbNewLine & _
    """Wavelengths=635" & vbTab & "532""" & vbNewLine & _
    """ImageFiles=C:\Documents and Settings\Example User\Desktop\cssEBV10_05\EBV10_5_medgreen_635.tif 0" & vbTab & "C:\Documents and Settings\Example User\Desktop\cssEBV10_05\EBV10_5_medgreen_532.tif 0""" & vbNewLine & _
    """NormalizationMethod=None""" & vbNewLine & _
    """NormalizationFactors=1" & vbTab & "1""" & vbNewLine & _
    """JpegImage=C:\Documents and Settings\Example User\Desktop\cssEBV10_05\EBV10_5_medgreen.jpg""" & vbNewLine & _
    """StdDev=Type 1""" & vbNewLine & _
    """RatioFormulations=W1/W2 (635/532)""" & vbNewLine & _
    """FeatureType=Circular""" & vbNewLine & _
    """Barcode=""" & vbNewLine & _
    """BackgroundSubtraction=LocalFeature""" & vbNewLine & _
    """ImageOrigin=7120, 8120""" & vbNewLine & _
    """JpegOrigin=7890, 8620""" & vbNewLine & _
    """Creator=GenePix Pro 6.0.0.54""" & vbNewLine & _
    """Scanner=GenePix 4000B [92483]""" & vbNewLine & _
    """FocusPosition=90""" & vbNewLine & _
    """Temperature=30.23""" & vbNewLine & _
    """LinesAveraged=2""" & vbNewLine & _
    """Comment=""" & vbNewLine & _
    """PMTGain=580" & vbTab & "420""" & vbNewLine & _
    """ScanPower=100" & vbTab & "100""" & vbNewLine & _
    """LaserPower=3.57" & vbTab & "4.3""" & vbNewLine & _
    """Filters=<Empty>" & vbTab & "<Empty>""" & vbNewLine & _
    """ScanRegion=1424,1624,2576,5256""" & vbNewLine & _
    """Supplier=CombiMatrix""" & vbNewLine & _
    """ArrayRevision=1.0""" & vbNewLine & _
    """Block""" & Chr(9) & """Column""" & Chr(9) & """Row""" & Chr(9) & """Name""" & Chr(9) & """ID""" & Chr(9) & """X""" & Chr(9) & """Y""" & Chr(9) & """Dia.""" & Chr(9) & """F635 Median""" & Chr(9) & """F635 Mean""" & Chr(9) & """F635 SD""" & Chr(9) & """F635 CV""" & Chr(9) & """B635""" & Chr(9) & """B635 Median""" & Chr(9) & """B635 Mean""" & Chr(9) & """B635 SD""" & Chr(9) & """B635 CV""" & Chr(9) & """% > B635+1SD""" & Chr(9) & """% > B635+2SD""" & Chr(9) & """F635 % Sat.""" & Chr(9) & """F532 Median""" & Chr(9) & """F532 Mean""" & Chr(9) & """F532 SD""" & Chr(9) & """F532 CV""" & Chr(9) & """B532""" & Chr(9) & """B532 Median""" & Chr(9) & """B532 Mean""" & Chr(9) & """B532 SD""" & Chr(9) & """B532 CV""" & Chr(9) & """% > B532+1SD""" & Chr(9) & """% > B532+2SD""" & Chr(9) & """F532 % Sat.""" & Chr(9) & """Ratio of Medians (635/532)""" & Chr(9) & """Ratio of Means (635/532)""" & Chr(9) & """Median of Ratios (635/532)""" & Chr(9) & """Mean of Ratios (635/532)""" & Chr(9) & """Ratios SD (635/532)""" & Chr(9) & """Rgn Ratio (635/532)""" & Chr(9) & """Rgn R2 (635/532)""" & Chr(9) & """F Pixels""" & Chr(9) & """B Pixels""" & Chr(9) & """Circularity""" & Chr(9) & """Sum of Medians (635/532)""" & Chr(9) & """Sum of Means (635/532)""" & Chr(9) & """Log Ratio (635/532)""" & Chr(9) & """F635 Median - B635""" & Chr(9) & """F532 Median - B532""" & Chr(9) & """F635 Mean - B635""" & Chr(9) & """F532 Mean - B532""" & Chr(9) & """F635 Total Intensity""" & Chr(9) & """F532 Total Intensity""" & Chr(9) & """SNR 635""" & Chr(9) & """SNR 532""" & Chr(9) & """Flags""" & Chr(9) & """Normalize""" & Chr(9) & """Autoflag"""" "
    Return str
  End Function

End Module
