''' <summary>
''' Runs external folding programs on a list of entries and reads the results back into them.
''' AddEntry builds the list, and Dir_Temp needs a value first. Analyze cleans the temp folder and
''' copies the chosen executable there from Dir_Home\Executables. It writes RF_In.txt with one
''' "&gt;RF_&lt;index&gt;" header per entry, runs the module and saves its output as RF_Out.txt.
''' File_Out_Read then matches each result to its entry by that index, and can also load PostScript
''' layout files. Dir_Temp holds no value until it is assigned.
''' </summary>
Public Class RNAFolderClass
    Private Dir_Temp_Val As String
    Public Dir_Home As String
    Public SavePostScript As Boolean = False
    Public noLP As Boolean = True
    Public Property Dir_Temp As String
        Set(value As String)
            ' An empty or missing folder falls back to Dir_Home\TempFiles, so Dir_Home must be set
            ' before this is assigned. The fallback folder is not created here; Analyze creates
            ' it.
            If value <> "" AndAlso System.IO.Directory.Exists(value) Then Dir_Temp_Val = value Else Dir_Temp_Val = System.IO.Path.Combine(Dir_Home, "TempFiles")
        End Set
        Get
            Return Dir_Temp_Val
        End Get
    End Property
    Public Entries() As Entry
    Private ReqTime As TimeSpan
    Public Function RequiredTime() As TimeSpan
        ' ReqTime is a structure, so the value is always returned. Before any Analyze run it is a
        ' zero TimeSpan.
        If Not IsNothing(ReqTime) Then Return ReqTime Else Return Nothing
    End Function
    Public FoldModule As RNAFoldModule = RNAFoldModule.RNAFold
    Public Sub New(Optional HomeDir As String = "")
        If HomeDir = "" Then Dir_Home = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "RNAFold") Else Dir_Home = HomeDir
    End Sub
    Public Sub Entries_Reset()
        Entries = Nothing
    End Sub
    Public Sub AddEntry(Seq As String, Optional FoldStr As String = Nothing)
        ' Entries set to Nothing means an empty list. Each call grows the array by exactly one
        ' slot and keeps the older entries.
        If IsNothing(Entries) Then ReDim Entries(0) Else ReDim Preserve Entries(UBound(Entries) + 1)
        Entries(UBound(Entries)) = New Entry
        Entries(UBound(Entries)).Sequence = Seq
        ' Nothing compares equal to "" in VB, so an omitted or empty structure leaves FoldString
        ' as Nothing.
        If FoldStr <> "" Then Entries(UBound(Entries)).FoldString = FoldStr
    End Sub
    Public Function EntryCount() As Integer
        If IsNothing(Entries) Then Return 0 Else Return UBound(Entries) + 1
    End Function
    Public Function Dir_Executables() As String
        Return System.IO.Path.Combine(Dir_Home, "Executables")
    End Function
    Public Function Get_ModuleName() As String
        ' Any other FoldModule value falls back to RNAfold.exe.
        If FoldModule = RNAFoldModule.RNAFold Then
            Return "RNAfold.exe"
        ElseIf FoldModule = RNAFoldModule.RNAeval Then
            Return "RNAeval.exe"
        ElseIf FoldModule = RNAFoldModule.RNAsubopt Then
            Return "RNAsubopt.exe"
        ElseIf FoldModule = RNAFoldModule.RNAplot Then
            Return "RNAplot.exe"
        Else
            Return "RNAfold.exe"
        End If
    End Function
    Public Function Dir_Temp_GetModulePath() As String
        Return System.IO.Path.Combine(Dir_Temp, Get_ModuleName)
    End Function
    Public Function Dir_Executables_GetModulePath() As String
        Return System.IO.Path.Combine(Dir_Executables, Get_ModuleName)
    End Function
    Public Function File_Bat_GetText() As String
        Dim RetStr As String = Get_ModuleName()
        ' Only RNAfold and RNAsubopt get -noLP. RNAfold with noLP yields "RNAfold.exe -noLP
        ' <RF_In.txt >RF_Out.txt". RNAplot yields "RNAplot.exe <RF_In.txt", with no output
        ' redirect.
        If FoldModule = RNAFoldModule.RNAFold OrElse FoldModule = RNAFoldModule.RNAsubopt Then If noLP Then RetStr &= " -noLP"
        RetStr &= " <RF_In.txt"
        If FoldModule <> RNAFoldModule.RNAplot Then RetStr &= " >RF_Out.txt"
        Return RetStr
    End Function
    Public Function File_Bat_Path() As String
        Return System.IO.Path.Combine(Dir_Temp, "RF_Bat.bat")
    End Function
    Public Sub File_Bat_Write()
        Dim x As New System.IO.StreamWriter(File_Bat_Path, False) : x.Write(File_Bat_GetText) : x.Close()
    End Sub
    Public Sub Dir_Temp_Prepare()
        ' The executable is copied only if it is absent, so any copy already in Dir_Temp is reused
        ' as it is.
        If Not System.IO.File.Exists(System.IO.Path.Combine(Dir_Temp, Get_ModuleName)) Then System.IO.File.Copy(System.IO.Path.Combine(Dir_Executables, Get_ModuleName), System.IO.Path.Combine(Dir_Temp, Get_ModuleName))
    End Sub
    Public Sub Dir_Temp_Clean(Optional RemoveAllExecutables = True)
        Dim cf As String
        For Each cf In System.IO.Directory.GetFiles(Dir_Temp)
            Dim tFile As String = System.IO.Path.GetFileName(cf)
            ' Only the four module executables are deleted. When RemoveAllExecutables is False,
            ' the current module is kept so that Dir_Temp_Prepare need not copy it again.
            If Mid(tFile, 1, 3) = "RNA" Then
                If RemoveAllExecutables = False AndAlso tFile = Get_ModuleName() Then Continue For
                If tFile = "RNAfold.exe" Or tFile = "RNAeval.exe" Or tFile = "RNAsubopt.exe" Or tFile = "RNAplot.exe" Then System.IO.File.Delete(cf)
            ElseIf tFile = "RF_In.txt" Or tFile = "RF_Out.txt" Or tFile = "RF_Bat.bat" Then
                System.IO.File.Delete(cf)
            ElseIf Mid(tFile, 1, 3) = "RF_" AndAlso Mid(tFile, Len(tFile) - 5, 6) = "_ss.ps" Then
                System.IO.File.Delete(cf)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs the module on the entries in Dir_Temp, as File_Bat_GetText says, and reads the results.
    ''' </summary>
    Public Sub Analyze()
        Dim StartTime As Date = Now
        If Not System.IO.Directory.Exists(Dir_Temp) Then System.IO.Directory.CreateDirectory(Dir_Temp)
        ' Removing the old RF_Out.txt and .ps files keeps a previous run's results from being read
        ' as new ones.
        Dir_Temp_Clean(False)
        Dir_Temp_Prepare()
        File_In_Write()
        Dim Args As String = File_Bat_GetText()
        ' The arguments are the text before "<", split once on the first space. "RNAfold.exe -noLP
        ' <RF_In.txt >RF_Out.txt" gives "-noLP". "RNAeval.exe <RF_In.txt >RF_Out.txt" leaves
        ' "RNAeval.exe ", whose part after the space trims to "".
        Dim OutText As String = RensaTra_Analyzer.RNAFold.RunModule(Dir_Temp_GetModulePath(), Split(Split(Args, "<")(0), " ", 2)(1).Trim, Dir_Temp, "RF_In.txt")
        ' Output is saved only when the command line redirects it, which excludes RNAplot. For
        ' RNAplot no RF_Out.txt exists, so File_Out_Read parses nothing.
        If Args.Contains(">RF_Out.txt") Then System.IO.File.WriteAllText(System.IO.Path.Combine(Dir_Temp, "RF_Out.txt"), OutText)
        ' The measured time covers cleaning, copying, writing and running, but not parsing.
        ReqTime = Now - StartTime
        File_Out_Read()
    End Sub
    Public Sub File_In_Write()
        Dim x As New System.IO.StreamWriter(System.IO.Path.Combine(Dir_Temp, "RF_In.txt"), False)
        Dim cEntry As Entry
        ' Entries must hold at least one entry, because For Each over Nothing throws.
        For Each cEntry In Me.Entries
            ' IndexOf finds the first identical reference. Each entry is a separate New Entry, so
            ' the number is its position, and File_Out_Read uses it to find the entry again.
            x.WriteLine(">RF_" & System.Array.IndexOf(Me.Entries, cEntry))
            x.WriteLine(cEntry.Sequence)
            ' RNAeval always gets a structure line, even a blank one. The other modules get one
            ' only when a structure was given.
            If Me.FoldModule = RNAFoldModule.RNAeval Or cEntry.FoldString <> "" Then x.WriteLine(cEntry.FoldString)
        Next
        x.Close()
    End Sub
    Public Sub File_Out_Read()
        Dim Eng As Integer, FoldString As String, CurrIndex As Integer, CurrPSString As String
        Dim CurrLine As String = "." : Dim CurrFileName As String
        If System.IO.File.Exists(System.IO.Path.Combine(Dir_Temp, "RF_Out.txt")) Then
            Dim sr As New System.IO.StreamReader(System.IO.Path.Combine(Dir_Temp, "RF_Out.txt"))
            Try
                ' CurrLine starts as "." so that the loop is entered. The loop ends when ReadLine
                ' returns Nothing at the end of the file.
                While Not IsNothing(CurrLine)
                    CurrLine = sr.ReadLine()
                    If Mid(CurrLine, 1, 4) = ">RF_" Then
                        CurrIndex = Val(Split(CurrLine, ">RF_")(1))
                        ' The line after a header is the echoed sequence; it is read only to skip
                        ' it.
                        CurrPSString = sr.ReadLine()
                        CurrLine = sr.ReadLine()
                        FoldString = Split(CurrLine, " (")(0)
                        If InStr(CurrLine, " (") > 0 Then
                            ' "((..)). ( -3.40)" gives the structure "((..))." and Val(" -3.40") =
                            ' -3.4. Storing that in an Integer rounds it to -3.
                            Eng = Val(Split(CurrLine, " (")(1).Replace(")", ""))
                        Else
                            ' This branch handles lines with no " (", such as "((..)) -3.40". The
                            ' first token is the structure and the rest is parsed as the energy.
                            FoldString = Split(CurrLine, " ")(0)
                            Eng = Val(Trim(Mid(CurrLine, Len(FoldString) + 1)))
                        End If
                        ' The header index must lie within Entries, or this assignment throws.
                        Entries(CurrIndex).FoldString = FoldString
                        Entries(CurrIndex).Energy = Eng
                    End If
                End While
            Finally
                sr.Close()
            End Try
        End If
        If SavePostScript = True Then
            Dim sr As System.IO.StreamReader
            ' A layout file is read for each entry index. An index with no RF_<i>_ss.ps file is
            ' skipped.
            For x = 0 To UBound(Entries)
                CurrFileName = System.IO.Path.Combine(Dir_Temp, "RF_" & x.ToString) & "_ss.ps"
                If System.IO.File.Exists(CurrFileName) = True Then sr = New System.IO.StreamReader(CurrFileName) Else Continue For
                Try
                    Entries(x).ReadPostScript(sr.ReadToEnd())
                Finally
                    sr.Close()
                End Try
            Next
        End If
    End Sub
    ''' <summary>
    ''' One sequence with its results. Energy is an Integer, so fractional energies are rounded when
    ''' parsed.
    ''' </summary>
    Public Class Entry
        Public Sequence As String
        Public FoldString As String
        Public Energy As Integer
        Public Suboptimal_FoldStrings() As String
        Public Suboptimal_Energies() As Integer
        Public FoldResult As String
        ''' <summary>
        ''' Row 0 holds x values and row 1 holds y values, one column per line; pairs use the same
        ''' layout. Values stay as the split strings.
        ''' </summary>
        Public PS_Coordinates(,)
        Public PS_Pairs(,)
        Public Sub ReadPostScript(ByVal PS_String As String)
            PS_Coordinates = Nothing
            PS_Pairs = Nothing
            ' The blocks are found by "/coor [" and "] def" joined with vbNewLine (CR LF). If a
            ' marker is missing, Split returns one element and index 1 throws.
            Dim CoorStr As String = Split(PS_String, "/coor [" & vbNewLine)(1)
            CoorStr = Split(CoorStr, vbNewLine & "] def")(0)
            Dim PairsStr As String = Split(PS_String, "/pairs [" & vbNewLine)(1)
            PairsStr = Split(PairsStr, vbNewLine & "] def")(0)
            ' With the brackets removed, a line such as "[72.5 130.0]" becomes "72.5 130.0".
            ' Splitting on a space then gives "72.5" and "130.0".
            CoorStr = CoorStr.Replace("[", "").Replace("]", "")
            PairsStr = PairsStr.Replace("[", "").Replace("]", "")
            Dim CoorArr = Split(CoorStr, vbNewLine)
            Dim PairArr = Split(PairsStr, vbNewLine)
            ReDim PS_Coordinates(1, UBound(CoorArr))
            ReDim PS_Pairs(1, UBound(PairArr))
            For x = 0 To UBound(CoorArr)
                PS_Coordinates(0, x) = Split(CoorArr(x), " ")(0)
                PS_Coordinates(1, x) = Split(CoorArr(x), " ")(1)
            Next
            For x = 0 To UBound(PairArr)
                PS_Pairs(0, x) = Split(PairArr(x), " ")(0)
                PS_Pairs(1, x) = Split(PairArr(x), " ")(1)
            Next
        End Sub
    End Class
End Class
