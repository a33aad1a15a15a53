' The main window of a viewer for hairpin prediction files: it opens a .mir file into a
' RensaTraFile, filters and sorts its hairpins, and shows them in a hairpin combo box, a
' ChartDirector-backed chart and a structure viewer, keeping one selected hairpin in step across
' all three. Opening runs ReadFilterSettings, FilterHairpins, SortHairpins and ApplyFilter in that
' order, and ApplyFilter ends in SetChartSeries and SelectHairpin; filter edits, sort changes and
' stringency changes re-run the tail of that chain. The shared Ini flag mutes the combo box change
' handlers while code sets those boxes itself. Further handlers export tab-separated reports,
' search oligo strings inside hairpin sequences, apply a bulge penalty to scores, and write a
' synthetic tab-separated array results file filled with random intensities.
Imports System.IO
Imports ChartDirector


''' <summary>
''' Startup form; Main runs its default instance, and Form1_Load also publishes it through MainForm.
''' </summary>
Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Set while the form loads and while code sets ComboBox_Hairpins itself; both combo box
    ''' TextChanged handlers return at once while it is True, so changes made by code do not loop
    ''' back into SelectHairpin or into re-sorting.
    ''' </summary>
    Public Ini As Boolean
    ''' <summary>
    ''' 0 sorts the filtered hairpins by descending RefScore, any other value by ascending Number;
    ''' ComboBox_Sort_TextChanged keeps it equal to ComboBox_Sort.SelectedIndex.
    ''' </summary>
    Public SortCat As Byte = 0 'Number = 0
    ''' <summary>
    ''' WithEvents lets the chart's ChartHairpinSelected and EditFilterClick events reach the
    ''' handlers below.
    ''' </summary>
    Friend WithEvents RensaTraChart As RENSATRA_Chart
    ''' <summary>
    ''' Built in Form1_Load around the structure picture box; this form pushes the selected hairpin,
    ''' trim size and AutoDraw setting into it.
    ''' </summary>
    Friend WithEvents HPViewer As HairpinViewer
    ''' <summary>
    ''' Nothing while no file is open. SetControls disables the panels and file menus in that state,
    ''' and most handlers test it before they use it.
    ''' </summary>
    Public RensaTraFile As RensaTraFile
    ''' <summary>
    ''' Built with an empty argument; Form1_Load fills in its directories before HPViewer receives
    ''' it.
    ''' </summary>
    Public RNAFolder As New RNAFolderClass("")

    ''' <summary>
    ''' Windows Forms dialogs and the clipboard calls used below need a single-threaded apartment.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        ' Running the My.Forms default instance keeps My.Forms.Form1 and the MainForm reference on
        ' the same object.
        Application.Run(My.Forms.Form1)
    End Sub

    ''' <summary>
    ''' Process.ProcessName carries no ".exe", so in practice the "VallaLor" test is the one that
    ''' matches. This process is counted too, so a second match means another instance is running,
    ''' and this one closes without further setup.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim PCnt As Integer
        For Each P As Process In Process.GetProcesses()
            If P.ProcessName = "VallaLor.exe" OrElse P.ProcessName = "VallaLor" Then
                PCnt += 1
                If PCnt > 1 Then
                    MsgBox("VallaLor is already running.")
                    Me.Close()
                    Exit Sub
                End If
            End If
        Next
        ' Ini stays set for the rest of setup, so change events raised while controls are prepared
        ' do nothing; it is cleared at the end.
        Ini = True

        ' CStr and the number-to-Text assignments in this form follow the current culture, while
        ' Val always reads a period as the decimal point; fixing en-US keeps text written here
        ' readable by Val.
        If Application.CurrentCulture.Name <> "en-US" Then
            Application.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        End If

        ' The chart library's license is registered before the chart wrapper is created.
        Chart.setLicenseCode("YOUR-CHARTDIRECTOR-LICENSE-CODE")

        ' The chart wrapper is tied to the designer's viewer, its container group box, this form
        ' and the position indicator; OpenFile repeats the same wiring.
        RensaTraChart = New RENSATRA_Chart
        RensaTraChart.ChartViewer = RensaTraChartViewer
        RensaTraChart.Container = GB_RensaTraChartViewer
        RensaTraChart.ContainerForm = Me
        RensaTraChart.PosIndicator = PictureBox_PosIndicator

        ' Both RNAFold folders are resolved under ProgFiles next to the executable, so the program
        ' works from wherever it is installed.
        RNAFolder.SavePostScript = True
        RNAFolder.Dir_Home = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles\RNAFold")
        RNAFolder.Dir_Temp = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles\RNAFold\TempFiles")

        ' HPViewer shares RNAFolder with this form, so the folder settings made just above apply
        ' to its structure drawings.
        HPViewer = New HairpinViewer(GroupBox_HairpinImage, PictureBox_HairpinImage, RNAFolder)
        MainForm = Me
        ' No file is loaded yet, so this call disables every file-dependent control.
        SetControls()
        Ini = False
    End Sub

    ''' <summary>
    ''' Every control listed here follows one flag, on when RensaTraFile is set and off when it is
    ''' Nothing; OpenFile and CloseFile call it after changing the file.
    ''' </summary>
    Public Sub SetControls()
        Dim Enabl As Boolean = Not IsNothing(RensaTraFile)
        Panel_Graph.Enabled = Enabl
        Panel_Struct.Enabled = Enabl
        Panel_Info.Enabled = Enabl
        MM_File_Export.Enabled = Enabl
        MM_File_Close.Enabled = Enabl
        MM_Edit.Enabled = Enabl
        MM_Tools_FindHairpin.Enabled = Enabl
        MM_Tools_FindSequence.Enabled = Enabl
        MM_Tools_MicroArrayDesign.Enabled = Enabl
        MM_Options.Enabled = Enabl
        MM_File_Info.Enabled = Enabl

    End Sub

    ''' <summary>
    ''' ApplyFilter fills the items in FiltHairpins order, so SelectedIndex maps straight to an
    ''' index in FiltHairpins.
    ''' </summary>
    Private Sub ComboBox_Hairpins_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Hairpins.TextChanged
        If Ini Then Exit Sub
        If IsNothing(RensaTraFile) Then
            ComboBox_Hairpins.Text = ""
            Return
        End If
        ' Text that matches no item (for example a partly typed name) gives SelectedIndex -1; the
        ' box then snaps back to the current selection, or is cleared when there is none.
        If ComboBox_Hairpins.SelectedIndex < 0 AndAlso ComboBox_Hairpins.Text <> "" Then
            If Not IsNothing(RensaTraFile.SelectedHairpin) Then
                ' Array.IndexOf gives -1 when the selected hairpin is not in the filtered list,
                ' and SelectedIndex -1 leaves the box with no selection.
                ComboBox_Hairpins.SelectedIndex = Array.IndexOf(RensaTraFile.FiltHairpins, RensaTraFile.SelectedHairpin)
            Else
                ComboBox_Hairpins.Text = ""
            End If
        Else
            ' Passing the combo box as sender tells SelectHairpin not to set the combo box again.
            If ComboBox_Hairpins.SelectedIndex >= 0 Then SelectHairpin(RensaTraFile.FiltHairpins(ComboBox_Hairpins.SelectedIndex), ComboBox_Hairpins)
        End If
    End Sub

    ''' <summary>
    ''' The chart is passed as sender, so SelectHairpin does not push the selection back into the
    ''' chart.
    ''' </summary>
    Private Sub RensaTraChart_ChartHairpinSelected(ByVal SelHP As RensaTraFile.Hairpin) Handles RensaTraChart.ChartHairpinSelected
        SelectHairpin(SelHP, RensaTraChart)
    End Sub

    ''' <summary>
    ''' Single point through which every view learns of a new selection. The sender is the view that
    ''' started the change and is skipped; any other sender, such as Me from ApplyFilter, updates
    ''' all views. A Nothing hairpin, or no open file, clears the selection everywhere.
    ''' </summary>
    Public Sub SelectHairpin(ByVal SelHP As RensaTraFile.Hairpin, ByVal sender As Object)
        If Not IsNothing(SelHP) AndAlso Not IsNothing(RensaTraFile) Then
            RensaTraFile.SelectedHairpin = SelHP
            If sender IsNot ComboBox_Hairpins Then
                ' Ini mutes ComboBox_Hairpins_TextChanged, so setting the index here does not call
                ' back into SelectHairpin.
                Ini = True
                ComboBox_Hairpins.SelectedIndex = Array.IndexOf(RensaTraFile.FiltHairpins, SelHP)
                Ini = False
            End If
            If sender IsNot RensaTraChart Then RensaTraChart.SetSelHP(SelHP)
            ' A hairpin details window, when one exists, gets the same hairpin and refreshes its
            ' information.
            If Not IsNothing(Form_HPDetails) Then
                Form_HPDetails.SelHP = SelHP
                Form_HPDetails.UpdateHairpinInfo(Nothing)
            End If
        Else
            ' Clearing branch: the file's selection, the combo text and the chart marker are all
            ' reset, with the same sender rule as above.
            If Not IsNothing(RensaTraFile) Then RensaTraFile.SelectedHairpin = Nothing
            Ini = True
            ComboBox_Hairpins.Text = ""
            Ini = False
            If sender IsNot RensaTraChart Then RensaTraChart.SetSelHP(Nothing)
        End If

        ' SetHairpinInfo reads RensaTraFile.SelectedHairpin, so it must run after the assignment
        ' above.
        SetHairpinInfo()
        ' HPViewer gets the hairpin last, and also gets Nothing when the selection was cleared.
        HPViewer.SelHP = SelHP
    End Sub

    ''' <summary>
    ''' Rebuilds the chart series from FiltHairpins and sizes the Y axis to the highest score plus
    ''' 10. The Subs series are emptied but not refilled here. With no filtered hairpins Count stays
    ''' 0 and the axis maximum becomes 10.
    ''' </summary>
    Public Sub SetChartSeries()
        If IsNothing(RensaTraChart) OrElse IsNothing(RensaTraFile) Then Exit Sub

        RensaTraChart.Series.Forward.ResetData()
        RensaTraChart.Series.Reverse.ResetData()
        RensaTraChart.Series.Forward_Reps.ResetData()
        RensaTraChart.Series.Reverse_Reps.ResetData()
        RensaTraChart.Series.Forward_Subs.ResetData()
        RensaTraChart.Series.Reverse_Subs.ResetData()

        Dim CCntF, CCntR As Integer

        Dim Count As Integer
        Dim SelHP As RensaTraFile.Hairpin

        If Not IsNothing(RensaTraFile.FiltHairpins) Then
            For Each SelHP In RensaTraFile.FiltHairpins
                ' Orientation 0 feeds the forward series and 1 the reverse series; classes "MM"
                ' and "RM" choose the main or the Reps series. A hairpin matching none of these is
                ' not drawn but still counts toward the axis maximum.
                If SelHP.Orientation = 0 Then
                    If SelHP.HPClass = "MM" Then
                        RensaTraChart.Series.Forward.AddHairpin(SelHP)
                    ElseIf SelHP.HPClass = "RM" Then
                        RensaTraChart.Series.Forward_Reps.AddHairpin(SelHP)
                    End If
                ElseIf SelHP.Orientation = 1 Then
                    If SelHP.HPClass = "MM" Then
                        RensaTraChart.Series.Reverse.AddHairpin(SelHP)
                    ElseIf SelHP.HPClass = "RM" Then
                        RensaTraChart.Series.Reverse_Reps.AddHairpin(SelHP)
                    End If
                End If

                ' Count is an Integer, so the Double score is rounded on assignment: a top
                ' RefScore of 57.6 gives Count 58 and an axis maximum of 68, and 57.3 gives 57 and
                ' 67.
                If SelHP.RefScore > Count Then
                    Count = SelHP.RefScore
                End If

                CCntF = RensaTraChart.Series.Forward.HairpinCount
                CCntR = RensaTraChart.Series.Reverse.HairpinCount

            Next
        End If
        ' MaxVal and AbsMax are set together, so the current view and its outer limit both fit the
        ' tallest hairpin.
        RensaTraChart.Y.MaxVal = Count + 10
        RensaTraChart.Y.AbsMax = Count + 10

    End Sub

    Public Sub RedrawChart()
        If IsNothing(RensaTraChart) OrElse IsNothing(RensaTraFile) Then Exit Sub
        RensaTraChart.DrawChart()
    End Sub

    ''' <summary>
    ''' Appends AddStr to EnStr through the ByRef argument and puts the separator in front only when
    ''' EnStr already has text: "A" then "B" gives "A, B", while an empty EnStr with "B" gives "B".
    ''' </summary>
    Private Function EnumStr(ByRef EnStr As String, ByVal AddStr As String, Optional ByVal SepStr As String = ", ") As String
        If EnStr <> "" Then
            EnStr += SepStr
        End If
        EnStr += AddStr
    End Function

    Private Sub MM_Edit_Filter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MM_Edit_Filter.Click
        EditFilter()
    End Sub

    ''' <summary>
    ''' Form_Filter2 receives the open file; on OK the filter settings are saved to disk, then the
    ''' filtered list is sorted and shown. Cancel changes nothing on screen.
    ''' </summary>
    Public Sub EditFilter()
        Dim FltForm As New Form_Filter2(RensaTraFile)
        If FltForm.ShowDialog = DialogResult.OK Then
            WriteFilterSettings()
            SortHairpins()
            ApplyFilter()
        End If
    End Sub

    ''' <summary>
    ''' Opens the same filter dialog, centred on the mouse position of the click: a click at (400,
    ''' 300) with a 200 x 150 dialog places its corner at (300, 225).
    ''' </summary>
    Private Sub RensaTraChart_EditFilterClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RensaTraChart.EditFilterClick
        Dim FltForm As New Form_Filter2(RensaTraFile)

        Dim Point As Point
        Point.X = e.X - FltForm.Width / 2
        Point.Y = e.Y - FltForm.Height / 2

        FltForm.StartPosition = FormStartPosition.Manual
        FltForm.Location = Point
        If FltForm.ShowDialog = DialogResult.OK Then
            WriteFilterSettings()
            SortHairpins()
            ApplyFilter()
        End If
    End Sub

    ''' <summary>
    ''' Writes eight lines in a fixed order: MinSize, MaxSize, MinRScore, MinWinCnt, Orientation and
    ''' the three class flags as numbers. ReadFilterSettings reads the same order, so any change has
    ''' to be made in both.
    ''' </summary>
    Public Sub WriteFilterSettings()
        If IsNothing(RensaTraFile) Then Exit Sub
        ' The settings file sits under ProgFiles next to the executable and is overwritten on
        ' every save (append is False).
        Dim FileStr As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles/FltSett.txt")

        Dim F As RensaTraFile.HairpinFilter
        Dim Sw As New StreamWriter(FileStr, False)
        F = RensaTraFile.Filters
        Sw.WriteLine(F.MinSize)
        Sw.WriteLine(F.MaxSize)
        Sw.WriteLine(F.MinRScore)
        Sw.WriteLine(F.MinWinCnt)
        Sw.WriteLine(F.Orientation)
        Sw.WriteLine(Val(F.MainHPs))
        Sw.WriteLine(Val(F.RepHPs))
        Sw.WriteLine(Val(F.SubHPs))
        Sw.Close()
    End Sub

    ''' <summary>
    ''' When the settings file is missing, the filters keep the values they already have.
    ''' </summary>
    Public Sub ReadFilterSettings()
        If IsNothing(RensaTraFile) Then Exit Sub
        Dim FileStr As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles/FltSett.txt")

        If File.Exists(FileStr) Then
            Dim F As RensaTraFile.HairpinFilter
            Dim Sr As New System.IO.StreamReader(FileStr)
            F = RensaTraFile.Filters
            ' Each value is parsed with Val in the order WriteFilterSettings wrote it; the flag
            ' lines become True for any nonzero number.
            F.MinSize = Val(Sr.ReadLine)
            F.MaxSize = Val(Sr.ReadLine)
            F.MinRScore = Val(Sr.ReadLine)
            F.MinWinCnt = Val(Sr.ReadLine)
            F.Orientation = Val(Sr.ReadLine)
            F.MainHPs = (Val(Sr.ReadLine) <> 0)
            ' MainHPs is forced on whatever the file holds; its line is still read, so the reads
            ' that follow stay aligned.
            F.MainHPs = True
            F.RepHPs = (Val(Sr.ReadLine) <> 0)
            F.SubHPs = (Val(Sr.ReadLine) <> 0)
            Sr.Close()
        End If
    End Sub

    ''' <summary>
    ''' Refills the hairpin list in FiltHairpins order, updates the count label (for example "12 of
    ''' 40 total") and rebuilds the chart series. A selection that the new filter removed is
    ''' dropped, and SelectHairpin with Me as sender then refreshes every view. Requires an open
    ''' file.
    ''' </summary>
    Public Sub ApplyFilter()
        ComboBox_Hairpins.Items.Clear()
        If Not IsNothing(RensaTraFile.FiltHairpins) Then
            Dim SelHP As RensaTraFile.Hairpin

            For Each SelHP In RensaTraFile.FiltHairpins
                ComboBox_Hairpins.Items.Add(SelHP.Name)
            Next
        End If
        Label_HPCnt.Text = RensaTraFile.FiltHairpinCount & " of " & CStr(RensaTraFile.HairpinCount) & " total"
        SetChartSeries()
        If Not IsNothing(RensaTraFile.SelectedHairpin) Then
            ' Without this, the details panel could keep showing a hairpin that is no longer in
            ' the list or on the chart.
            If IsNothing(RensaTraFile.FiltHairpins) OrElse Array.IndexOf(RensaTraFile.FiltHairpins, RensaTraFile.SelectedHairpin) < 0 Then
                RensaTraFile.SelectedHairpin = Nothing
            End If
        End If
        SelectHairpin(RensaTraFile.SelectedHairpin, Me)
    End Sub

    Private Sub MM_File_Open_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MM_File_Open.Click
        OpenFile()
    End Sub

    ''' <summary>
    ''' Cancelling the dialog keeps the current file open; once a file is chosen, the current one is
    ''' closed before reading, so a failed read leaves no file loaded and the controls disabled.
    ''' </summary>
    Public Sub OpenFile()
        Dim fil As New OpenFileDialog
        fil.Filter = "RensaTra files (*.mir)|*.mir"
        If fil.ShowDialog() = DialogResult.Cancel Then Exit Sub

        ' The wait form is shown without blocking; DoEvents lets it paint before the read, which
        ' blocks the UI thread.
        Dim Form_Wait As New Form_Wait

        CloseFile()

        Form_Wait.Label_Message.Text = "Reading File....Please Wait."
        Form_Wait.Button_Abort.Visible = False
        Form_Wait.Height = 80
        Form_Wait.Show()
        Application.DoEvents()

        RensaTraFile = New RensaTraFile
        ' A result of Nothing means the file was not accepted; the new instance created just above
        ' is then discarded.
        RensaTraFile = RensaTraFile.Read_RensaTraFile(fil.FileName)
        If IsNothing(RensaTraFile) Then
            Form_Wait.Close()
            MsgBox("The Selected File is not a Valid RensaTra File.")
            Exit Sub
        End If
        ' A freshly read file carries no stringency penalty, so the stored level goes back to 0.
        ' The Stringency setter compares against it, and a stale value would make setting that
        ' level again skip AdjustStringency.
        _Stringency = 0
        RensaTraFile.FileName = fil.FileName

        Dim SelHP As RensaTraFile.Hairpin
        ' The list is first filled from all hairpins; ApplyFilter later replaces it with the
        ' filtered ones.
        ComboBox_Hairpins.Items.Clear()
        If Not IsNothing(RensaTraFile.Hairpins) Then
            For Each SelHP In RensaTraFile.Hairpins
                ComboBox_Hairpins.Items.Add(SelHP.Name)
            Next
        End If

        RensaTraChart.RensaTraFile = RensaTraFile
        RensaTraChart.ChartViewer = RensaTraChartViewer
        RensaTraChart.Container = GB_RensaTraChartViewer
        RensaTraChart.ContainerForm = Me
        RensaTraChart.PosIndicator = PictureBox_PosIndicator

        ' The X axis spans the whole sequence, from its minimum up to SequenceSize.
        RensaTraChart.X.MaxVal = RensaTraFile.SequenceSize
        RensaTraChart.X.AbsMax = RensaTraFile.SequenceSize
        RensaTraChart.AName = "VMC"
        Me.Text = Path.GetFileName(RensaTraFile.FileName)
        ' ReadFilterSettings returns at once without a file, so it must follow the assignment of
        ' RensaTraFile. Filtering, sorting and display then follow in that order.
        ReadFilterSettings()

        RensaTraFile.FilterHairpins(True)
        SortHairpins()
        ApplyFilter()
        SetControls()

        ' A scorer that already exists has its master weight returned to 0 for the new file; the
        ' export reports this weight as a percentage.
        If Not IsNothing(StatScorer) Then
            StatScorer.PenaltyMasterWeight = 0
        End If

        Form_Wait.Close()
    End Sub

    ''' <summary>
    ''' Fills the detail labels from SelectedHairpin, or blanks them when nothing is selected.
    ''' Numbers go to Text through implicit conversion; the score is rounded to one decimal, so
    ''' 42.37 shows as 42.4. The text box gets GetInfoText(False), while copy and save use
    ''' GetInfoText(True).
    ''' </summary>
    Public Sub SetHairpinInfo()
        If Not (IsNothing(RensaTraFile)) AndAlso Not IsNothing(RensaTraFile.SelectedHairpin) Then
            With RensaTraFile.SelectedHairpin
                Label_HPName.Text = .Name
                Label_HPOrient.Text = .OrientationToString
                Label_HPStart.Text = .StartPos_Abs
                Label_HPEnd.Text = .EndPos_Abs
                Label_HPSize.Text = .Size
                Label_HPScore.Text = Math.Round(.RefScore, 1)
                Label_HPRank.Text = .Rank
                Label_HPWinAbs.Text = .WindowCount
                Label_HPWinRel.Text = .WindowCountAll(True)
                Label_HPSubCnt.Text = .SubCount
                Label_HPRepCnt.Text = .RepCount
                TextBox_HPInfo.Text = .GetInfoText(False)
                Button_SaveInfo.Enabled = True
                Button_CopyInfo.Enabled = True
            End With
        Else
            ResetHairpinInfo()

        End If
    End Sub

    ''' <summary>
    ''' Also disables Save and Copy, so those buttons act only while a hairpin is selected.
    ''' </summary>
    Public Sub ResetHairpinInfo()
        Label_HPName.Text = ""
        Label_HPOrient.Text = ""
        Label_HPStart.Text = ""
        Label_HPEnd.Text = ""
        Label_HPSize.Text = ""
        Label_HPScore.Text = ""
        Label_HPWinAbs.Text = ""
        Label_HPWinRel.Text = ""
        Label_HPSubCnt.Text = ""
        Label_HPRepCnt.Text = ""
        Label_HPRank.Text = ""
        TextBox_HPInfo.Text = ""
        Button_SaveInfo.Enabled = False
        Button_CopyInfo.Enabled = False
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Label7_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Asks for a trim size of at least 50. The default is the file's MaxScoreLen with a " (Score
    ''' Size)" suffix when that is positive; otherwise it is the label's value, or 100. Accepting
    ''' the default text unchanged keeps Size. For example, MaxScoreLen 120 offers "120 (Score
    ''' Size)", typing 80 sets 80, and typing 40 or cancelling (which returns "", read as 0) changes
    ''' nothing.
    ''' </summary>
    Public Sub Label_TrimSize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label_TrimSize.Click
        Dim DefaultSize As String
        Dim Size As Integer
        If RensaTraFile.Properties.MaxScoreLen > 0 Then
            Size = RensaTraFile.Properties.MaxScoreLen
            DefaultSize = CStr(Size) & " (Score Size)"
        Else
            Size = Val(Label_TrimSize.Text)
            If Size = 0 Then Size = 100
            DefaultSize = CStr(Size)
        End If
        Dim Inp As Object
        Dim NewSize As Integer
        Inp = InputBox("Enter Trim Size (>= 50):", , DefaultSize)
        If Inp = DefaultSize Then
            NewSize = Size
        Else
            If Val(Inp) < 50 Then Exit Sub
            NewSize = Val(Inp)
        End If
        Label_TrimSize.Text = NewSize
        HPViewer.TrimSize = NewSize

    End Sub

    ''' <summary>
    ''' Checking the box with no usable size opens the size prompt. If the size is still below 50,
    ''' unchecking the box re-enters this handler with Checked False, which disables the label and
    ''' sets the viewer's TrimSize to 0 before the outer call exits. Unchecking always passes 0.
    ''' </summary>
    Private Sub CheckBox_Trim_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_Trim.CheckedChanged
        Dim NewSize As Integer
        If CheckBox_Trim.Checked Then
            NewSize = Val(Label_TrimSize.Text)
            If NewSize < 50 Then
                Label_TrimSize_Click(sender, e)
                NewSize = Val(Label_TrimSize.Text)
            End If
            If NewSize < 50 Then
                NewSize = 0
                CheckBox_Trim.Checked = False
                Exit Sub
            End If
        End If
        Label_TrimSize.Enabled = CheckBox_Trim.Checked
        HPViewer.TrimSize = NewSize
    End Sub

    Private Sub MM_File_Close_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MM_File_Close.Click
        CloseFile()
    End Sub

    ''' <summary>
    ''' RensaTraFile is cleared first, so the change handlers raised by the resets below find no file
    ''' and neither sort nor select. Resetting the sort box returns to score order for the next
    ''' file, and unchecking Trim sets the viewer's TrimSize to 0.
    ''' </summary>
    Public Sub CloseFile()
        RensaTraFile = Nothing
        ResetHairpinInfo()
        ComboBox_Hairpins.Items.Clear()
        ComboBox_Hairpins.Text = ""
        ComboBox_Sort.SelectedIndex = 0
        Label_TrimSize.Text = ""
        Label_HPCnt.Text = ""
        CheckBox_Trim.Checked = False
        RensaTraChart.Reset()

        HPViewer.Reset()
        ' Runs last, after RensaTraFile is cleared, so it disables the file-dependent controls.
        SetControls()
    End Sub

    ''' <summary>
    ''' Sorts FiltHairpins in place, using a parallel key array with Array.Sort. For SortCat 0 the
    ''' keys are RefScore, sorted ascending and then reversed: scores 3, 9, 5 become 9, 5, 3.
    ''' Otherwise the keys are Number, ascending. Array.Sort is not stable, so equal keys keep no
    ''' fixed order. Requires an open file.
    ''' </summary>
    Public Sub SortHairpins()
        If Not IsNothing(RensaTraFile.FiltHairpins) Then
            Dim SortArr(UBound(RensaTraFile.FiltHairpins)) As Object
            For c As Integer = 0 To UBound(RensaTraFile.FiltHairpins)
                If SortCat = 0 Then
                    SortArr(c) = RensaTraFile.FiltHairpins(c).RefScore
                Else
                    SortArr(c) = RensaTraFile.FiltHairpins(c).Number
                End If
            Next
            Array.Sort(SortArr, RensaTraFile.FiltHairpins)
            If SortCat = 0 Then Array.Reverse(RensaTraFile.FiltHairpins)
        End If
    End Sub

    Private Sub ComboBox_Sort_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Sort.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Typed text that matches no option restores SortCat's entry; that assignment raises this
    ''' event again, and the second pass finds the same index and does nothing. A real change stores
    ''' the new category and, when a file is open, re-sorts and refreshes. CloseFile's reset to
    ''' index 0 sets SortCat to 0 without sorting, because RensaTraFile is already Nothing.
    ''' </summary>
    Private Sub ComboBox_Sort_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Sort.TextChanged
        If Ini Then Exit Sub
        If ComboBox_Sort.SelectedIndex < 0 Then
            ComboBox_Sort.SelectedIndex = SortCat
        ElseIf SortCat <> ComboBox_Sort.SelectedIndex Then
            SortCat = ComboBox_Sort.SelectedIndex
            If IsNothing(RensaTraFile) Then Exit Sub
            SortHairpins()
            ApplyFilter()
        End If
    End Sub

    Private Sub Button_FindHairpin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_FindHairpin.Click
        FindHairpin()
    End Sub

    Private Sub MM_Tools_FindHairpin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MM_Tools_FindHairpin.Click
        FindHairpin()
    End Sub

    ''' <summary>
    ''' The input is upper-cased and matched exactly against the combo box items, so only hairpins
    ''' in the current filtered list can be found and the stored names must match in full. Typing
    ''' "mir-12" searches for "MIR-12". Setting SelectedIndex raises TextChanged, which selects the
    ''' hairpin in every view.
    ''' </summary>
    Public Sub FindHairpin()
        Dim Inp As String
        Inp = InputBox("Enter Hairpin Name:", "Find Hairpin", "")
        If Inp = "" Then Exit Sub
        Dim Id As Integer
        Id = ComboBox_Hairpins.Items.IndexOf(UCase(Inp))
        If Id < 0 Then
            MsgBox("Hairpin Not Found!")
        Else
            ComboBox_Hairpins.SelectedIndex = Id
        End If

    End Sub


    Private Sub GroupBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub

    Private Sub Panel_Info_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    Private Sub GB_RensaTraChartViewer_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GB_RensaTraChartViewer.Enter

    End Sub

    Private Sub Splitter_H_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)

    End Sub

    ''' <summary>
    ''' Writes a tab-separated report: file and source details, the prediction parameters stored in
    ''' the file, this program's filters, and a table of the filtered hairpins. The suggested file
    ''' name is the .mir name plus "_Export.txt".
    ''' </summary>
    Private Sub MM_File_Export_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MM_File_Export.Click
        Dim Fil As New SaveFileDialog
        Fil.Filter = "Text Files (*.txt)|*.txt"
        Fil.FileName = Path.GetFileNameWithoutExtension(RensaTraFile.FileName) & "_Export.txt"
        If Fil.ShowDialog = DialogResult.Cancel Then Exit Sub
        Dim Sr As New StreamWriter(Fil.FileName)
        Sr.WriteLine("Export of RensaTra File Data")
        Sr.WriteLine("------------------------")
        Sr.WriteLine("RensaTra File              :" & vbTab & Path.GetFileName(RensaTraFile.FileName))
        Sr.WriteLine("RensaTra Analyzer Version  :" & vbTab & RensaTraFile.ProgVersion)
        Sr.WriteLine()
        Sr.WriteLine("Source File:")
        Sr.WriteLine("------------------------------------")
        Sr.WriteLine("File Name              :" & vbTab & Path.GetFileName(RensaTraFile.SourceFileName))
        Sr.WriteLine("Sequence Size          :" & vbTab & CStr(RensaTraFile.SequenceSize))
        Sr.WriteLine("Sequence Orientation(s):" & vbTab & RensaTraFile.OrientToStr(RensaTraFile.Properties.Orientation))
        Sr.WriteLine("Sequence Conformation  :" & vbTab & RensaTraFile.ConformToStr(RensaTraFile.Properties.Conformation))
        Sr.WriteLine()
        Sr.WriteLine("RensaTra Analysis Prediction Parameters:")
        Sr.WriteLine("------------------------------------")
        Sr.WriteLine("Max. Size Calc.Score   :" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Properties.MaxScoreLen))
        Sr.WriteLine("Max. Size Assign SHPs  :" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Properties.MaxSubLen))
        Sr.WriteLine("Max. Size Assign RHPs  :" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Properties.MaxRepLen))
        Sr.WriteLine("Filters: Min. HP Size  :" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Properties.MinHPSize))
        Sr.WriteLine("         Max. HP Size  :" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Properties.MaxHPSize))
        Sr.WriteLine("         Min. HP Score :" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Properties.MinRScore))
        Sr.WriteLine("Total # of Hairpins    :" & vbTab & CStr(RensaTraFile.HairpinCount))
        Sr.WriteLine()
        Sr.WriteLine("VallaLor Parameters")
        Sr.WriteLine("----------------------")
        If Not IsNothing(StatScorer) Then
            ' The weight is printed as a percentage, so 0.25 appears as "25%"; without a scorer
            ' the line is left out.
            Sr.WriteLine("Stringency Adjustment  :" & vbTab & StatScorer.PenaltyMasterWeight * 100 & "%")
        End If
        Sr.WriteLine("Filters: Min. HP Size  :" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Filters.MinSize))
        Sr.WriteLine("         Max. HP Size  :" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Filters.MaxSize))
        Sr.WriteLine("         Min. HP Score :" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Filters.MinRScore))
        Sr.WriteLine("         Min. Wind.Cnt.:" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Filters.MinWinCnt))
        Sr.WriteLine("         HP Classes    :" & vbTab & RensaTraFile.Filters.ToText(RensaTraFile.HairpinFilter.ValueType.ClassStr))
        Sr.WriteLine("# of Filtered Hairpins :" & vbTab & CStr(RensaTraFile.FiltHairpinCount))
        Sr.WriteLine()
        Sr.WriteLine("Hairpins:")
        Sr.WriteLine("Rank" & vbTab & "Name" & vbTab & "Orientation" & vbTab & "Start" & vbTab &
         "Apex" & vbTab & "Size" & vbTab & "Score" & vbTab & "Sub HPs" & vbTab & "Rep HPs" & vbTab & "Wind.Cnt.Abs." & vbTab & "Wind.Cnt.Rel." & vbTab)
        If Not IsNothing(RensaTraFile.FiltHairpins) Then
            ' The table works on a copy of the array, so sorting it by Number leaves the on-screen
            ' order of FiltHairpins as it is.
            Dim OrgArr(UBound(RensaTraFile.FiltHairpins)) As RensaTraFile.Hairpin : Array.Copy(RensaTraFile.FiltHairpins, OrgArr, OrgArr.Length)
            Dim NumAr(UBound(OrgArr)) As Integer
            ' NumAr holds each hairpin's Number and serves as the sort key for the copy, so rows
            ' come out in ascending Number order whatever the current sort choice.
            For c As Integer = 0 To UBound(OrgArr) : NumAr(c) = OrgArr(c).Number : Next : Array.Sort(NumAr, OrgArr)
            Dim SelHP As RensaTraFile.Hairpin
            For Each SelHP In OrgArr
                Sr.WriteLine(SelHP.Rank & vbTab & SelHP.Name & vbTab &
                                   SelHP.OrientationToString & vbTab &
                                   SelHP.StartPos_Abs & vbTab &
                                   SelHP.ApexPosAbs & vbTab &
                                   SelHP.Size & vbTab &
                                   Math.Round(SelHP.RefScore, 1) & vbTab &
                                   SelHP.SubCount & vbTab &
                                   SelHP.RepCount & vbTab &
                                   SelHP.WindowCount & vbTab &
                                   SelHP.WindowCountAll(True) & vbTab)
            Next

        End If
        Sr.Close()
    End Sub

    ''' <summary>
    ''' Hiding the chart panel sets its height to 0; showing it restores a fixed 330 pixels, not the
    ''' height it had before.
    ''' </summary>
    Private Sub MM_Options_PanelChart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MM_Options_PanelChart.Click
        If MM_Options_PanelChart.Checked Then
            MM_Options_PanelChart.Checked = False
            Panel_Graph.Height = 0
            Panel_Graph.Visible = False
            Splitter1.Visible = False
        Else
            MM_Options_PanelChart.Checked = True
            Panel_Graph.Height = 330
            Panel_Graph.Visible = True
            Splitter1.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Hides or shows the structure panel by width (0 or a fixed 248 pixels), and the AutoDraw menu
    ''' entry is hidden or shown along with it.
    ''' </summary>
    Private Sub MM_Options_PanelHP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MM_Options_PanelHP.Click
        If MM_Options_PanelHP.Checked Then
            MM_Options_PanelHP.Checked = False
            MM_Options_AutoDraw.Visible = False
            Splitter_V1.Visible = False
            Panel_Struct.Width = 0
        Else
            MM_Options_PanelHP.Checked = True
            MM_Options_AutoDraw.Visible = True
            Splitter_V1.Visible = True
            Panel_Struct.Width = 248
        End If
    End Sub

    ''' <summary>
    ''' Flips the check mark and passes the new state to the viewer.
    ''' </summary>
    Private Sub MM_Options_AutoDraw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MM_Options_AutoDraw.Click
        If MM_Options_AutoDraw.Checked Then
            MM_Options_AutoDraw.Checked = False
        Else
            MM_Options_AutoDraw.Checked = True
        End If
        HPViewer.AutoDraw = MM_Options_AutoDraw.Checked
    End Sub

    Private Sub MM_File_Quit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MM_File_Quit.Click
        Me.Close()
    End Sub

    Private Sub Button_CopyInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_CopyInfo.Click
        If IsNothing(RensaTraFile.SelectedHairpin) Then Exit Sub
        ' GetInfoText(True) is used here, not the False form shown on screen; the second argument
        ' True keeps the data on the clipboard after the program exits.
        Clipboard.SetDataObject(RensaTraFile.SelectedHairpin.GetInfoText(True), True)
    End Sub

    Private Sub Button_SaveInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_SaveInfo.Click
        If IsNothing(RensaTraFile.SelectedHairpin) Then Exit Sub
        Dim Fil As New SaveFileDialog
        Fil.Filter = "Text Files (*.txt)|*.txt"
        ' The suggested file name is the hairpin's name plus ".txt".
        Fil.FileName = RensaTraFile.SelectedHairpin.Name & ".txt"
        If Fil.ShowDialog = DialogResult.Cancel Then Exit Sub
        Dim Sr As New StreamWriter(Fil.FileName)
        Sr.Write(RensaTraFile.SelectedHairpin.GetInfoText(True))
        Sr.Close()
    End Sub

    Private Sub Panel_Info_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel_Info.Resize
        Dim RestHeight = Me.Height - Panel_Graph.Height - Panel_Info.Height
    End Sub

    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

    End Sub

    Private Sub Panel_Struct_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel_Struct.Paint

    End Sub

    Private Sub Panel_Struct_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_Struct.MouseMove

    End Sub

    ''' <summary>
    ''' Builds the same file summary as the export, with " nt." units, and shows it in a modal
    ''' Form_Info. The three filter lines get the unit only when their value is nonzero; both
    ''' branches end the line, so later lines stay aligned.
    ''' </summary>
    Private Sub MM_File_Info_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MM_File_Info.Click
        Dim Sw As New StringWriter
        Dim Frm As Form_Info

        Sw.WriteLine("RensaTra File Name         :" & vbTab & Path.GetFileName(RensaTraFile.FileName))
        Sw.WriteLine("RensaTra Analyzer Version  :" & vbTab & RensaTraFile.ProgVersion)
        Sw.WriteLine()
        Sw.WriteLine("Source File:")
        Sw.WriteLine("------------------------------------")
        Sw.WriteLine("File Name              :" & vbTab & Path.GetFileName(RensaTraFile.SourceFileName))
        Sw.WriteLine("Sequence Size          :" & vbTab & CStr(RensaTraFile.SequenceSize) & " nt.")
        Sw.WriteLine("Sequence Orientation(s):" & vbTab & RensaTraFile.OrientToStr(RensaTraFile.Properties.Orientation))
        Sw.WriteLine("Sequence Conformation  :" & vbTab & RensaTraFile.ConformToStr(RensaTraFile.Properties.Conformation))
        Sw.WriteLine()
        Sw.WriteLine("RensaTra Analysis Prediction Parameters:")
        Sw.WriteLine("------------------------------------")
        Sw.WriteLine("Max. Size Calc.Score   :" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Properties.MaxScoreLen) & " nt.")
        Sw.WriteLine("Max. Size Assign SHPs  :" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Properties.MaxSubLen) & " nt.")
        Sw.WriteLine("Max. Size Assign RHPs  :" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Properties.MaxRepLen) & " nt.")
        Sw.Write("Filters: Min. HP Size  :" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Properties.MinHPSize))
        If RensaTraFile.Properties.MinHPSize <> 0 Then Sw.Write(" nt." & vbNewLine) Else Sw.Write(vbNewLine)
        Sw.Write("         Max. HP Size  :" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Properties.MaxHPSize))
        If RensaTraFile.Properties.MaxHPSize <> 0 Then Sw.Write(" nt." & vbNewLine) Else Sw.Write(vbNewLine)
        Sw.Write("         Min. HP Score :" & vbTab & RensaTraFile.SettValToStr(RensaTraFile.Properties.MinRScore))
        If RensaTraFile.Properties.MinRScore <> 0 Then Sw.Write(" nt." & vbNewLine) Else Sw.Write(vbNewLine)
        Sw.WriteLine()
        Sw.WriteLine("Total # of Hairpins    :" & vbTab & CStr(RensaTraFile.HairpinCount))
        Frm = New Form_Info()
        Frm.Text = "RensaTra File Info"
        Frm.TextBox_Info.Text = Sw.ToString
        Sw.Close()
        Frm.ShowDialog()
    End Sub

    Private Sub MM_Help_About_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim About As New Form_About
        About.ShowDialog()
    End Sub

    Private Sub MM_Help_HelpFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MM_Help_HelpFile.Click
        ' When Help.txt is missing nothing happens. Otherwise the text opens in a resizable window
        ' that does not block the main form.
        Dim fileString As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles/Help.txt")
        If File.Exists(fileString) Then
            Dim Sr As New System.IO.StreamReader(fileString)
            Dim FrmInf As New Form_Info
            FrmInf.Text = "VallaLor Help"
            FrmInf.FormBorderStyle = FormBorderStyle.Sizable
            FrmInf.Width = 700
            FrmInf.Height = 450
            FrmInf.Icon = Me.Icon
            FrmInf.Show()
            FrmInf.TextBox_Info.Text = Sr.ReadToEnd()
            Sr.Close()
        End If
    End Sub

    Private Sub MM_Help_About_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MM_Help_About.Click
        ' The version shown is major.minor of the running assembly; the text box is filled from
        ' About.txt when that file exists.
        Dim VerMaj As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major.ToString()
        Dim VerMin As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor.ToString()
        Dim VerStr As String = VerMaj & "." & VerMin
        Dim fileString As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles/About.txt")
        Dim FAbout As New Form_About
        FAbout.Text = "About VallaLor"
        FAbout.Label_ProgName.Text = "VallaLor"
        FAbout.Label_VersionNumber.Text = VerMaj & "." & VerMin
        FAbout.Label_AuthorName.Text = "Evteno Elradex"

        If File.Exists(fileString) Then
            Dim Sr As New System.IO.StreamReader(fileString)
            FAbout.TextBox_About.Text = Sr.ReadToEnd()
            Sr.Close()
        End If

        FAbout.ShowDialog()
    End Sub

    Private Sub MM_Tools_MicroArrayDesign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MM_Tools_MicroArrayDesign.Click
        ' The design dialog opens only when the file has at least one hairpin left after
        ' filtering.
        If Not IsNothing(RensaTraFile) AndAlso RensaTraFile.FiltHairpinCount > 0 Then
            Dim fril As New Form_ArrayOligos(RensaTraFile)
            fril.ShowDialog()
        End If
    End Sub

    Private Sub MM_Tools_MicroArrayAnalysis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MM_Tools_MicroArrayAnalysis.Click
        Dim Ofl As New OpenFileDialog
        Ofl.Filter = "Text Files (*.txt)|*.txt|GPR Files (*.gpr)|*.gpr|All Files (*.*)|*.*"
        ' FilterIndex is 1-based, so 3 preselects "All Files".
        Ofl.FilterIndex = 3
        If Ofl.ShowDialog <> DialogResult.OK Then Exit Sub

        Dim Frm_ImportSett As Form_ArrayImport
        Frm_ImportSett = New Form_ArrayImport
        Frm_ImportSett.ResultsFile = Ofl.FileName
        Dim Res As DialogResult
        Res = Frm_ImportSett.ShowDialog()
        If Res = DialogResult.OK Then
            Dim Frm_Read As Form_ArrayRead
            Frm_Read = New Form_ArrayRead
            Frm_Read.ResultsFile = Ofl.FileName
            ' The column and header choices made in the import dialog are copied onto the reader
            ' form before it opens.
            Frm_Read.ID_Indices = Frm_ImportSett.ID_Indices
            Frm_Read.ID_Names = Frm_ImportSett.ID_Names
            Frm_Read.HeaderLine = Frm_ImportSett.HeaderLine
            Frm_Read.HeaderContainsData = Frm_ImportSett.HeaderContainsData
            Frm_Read.FlagTabs = Frm_ImportSett.FlagTabs
            Res = Frm_Read.ShowDialog()

            If Res = DialogResult.OK Then
            End If
        End If

    End Sub

    Private Sub Button_FindSequence_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_FindSequence.Click
        FindSequence()
    End Sub

    Private Sub MM_Tools_FindSequence_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MM_Tools_FindSequence.Click
        FindSequence()
    End Sub

    ''' <summary>
    ''' An accepted range is applied only when 1 &lt;= SelStart &lt; SelEnd &lt;= SequenceSize; with
    ''' a 1000 nt sequence, 200..350 is used and 350..200 is ignored. Cancelling after a preview
    ''' (PreviewIndex &gt;= 0) clears the chart's selection instead.
    ''' </summary>
    Public Sub FindSequence()
        Dim fin As New Form_FindSequence(RensaTraFile)
        fin.VMC = RensaTraChart
        If fin.ShowDialog() = DialogResult.OK Then
            If fin.SelStart > 0 AndAlso fin.SelStart <= RensaTraFile.SequenceSize Then
                If fin.SelEnd > fin.SelStart AndAlso fin.SelEnd <= RensaTraFile.SequenceSize Then
                    RensaTraChart.SelStartPos = fin.SelStart
                    RensaTraChart.SelEndPos = fin.SelEnd
                    RensaTraChart.SelOrient = fin.SelOrient
                    ' Zooms unless the current view already lies inside the selection, centring on
                    ' its midpoint: 200..350 centres on 275.
                    If RensaTraChart.X.MinVal < fin.SelStart OrElse RensaTraChart.X.MaxVal > fin.SelEnd Then
                        RensaTraChart.ZoomX(1, fin.SelStart + (fin.SelEnd - fin.SelStart) / 2, False)
                    End If
                    RensaTraChart.DrawChart()
                End If
            End If
        ElseIf fin.PreviewIndex >= 0 Then
            RensaTraChart.ResetSelection()
            RensaTraChart.DrawChart()
        End If
    End Sub

    ''' <summary>
    ''' For each filtered hairpin and each oligo, finds every occurrence in Hp.Sequence and writes
    ''' tab-separated rows (oligo, hairpin name, start, end, position, overlap) to the info text
    ''' box, replacing its contents. Requires filtered hairpins to exist.
    ''' </summary>
    Public Sub MatchOligos(ByVal Oligos() As String)
        Dim ApexPosLowAbs As Integer
        Dim ApexPosUpAbs As Integer
        Dim HairpinStr As String

        Dim Pos As Integer

        Dim MinOlSize As Integer = 10
        Dim MaxOlSize As Integer = -2

        Dim Ol As Integer
        Dim Sw As New StringWriter

        For Each Hp As RensaTraFile.Hairpin In RensaTraFile.FiltHairpins
            HairpinStr = Hp.Sequence
            ApexPosLowAbs = Hp.ApexOpenPos
            ApexPosUpAbs = Hp.ApexClosePos

            For Each SeqStr As String In Oligos

                Pos = 0
                Do
                    ' CompareMethod.Text makes the search case-insensitive, and restarting at Pos
                    ' + 1 also finds overlapping occurrences. Pos is 1-based; an oligo "ACGU"
                    ' found at 5 covers 5..8.
                    Pos = InStr(Pos + 1, HairpinStr, SeqStr, CompareMethod.Text)
                    If Pos > 0 Then
                        Ol = CalcOverlap(Pos, Pos + SeqStr.Length - 1, ApexPosLowAbs, ApexPosUpAbs)
                        ' A row is kept when the overlap is between MaxOlSize (-2) and MinOlSize
                        ' (10), both limits included.
                        If Ol >= MaxOlSize AndAlso Ol <= MinOlSize Then
                            Sw.WriteLine(SeqStr & vbTab & Hp.Name & vbTab & Hp.StartPos_Abs & vbTab & Hp.EndPos_Abs & vbTab & Pos & vbTab & Ol)
                        End If
                    End If
                Loop While Pos > 0
            Next

        Next
        TextBox_HPInfo.Text = Sw.ToString
        Sw.Close()
    End Sub

    ''' <summary>
    ''' Form_Info serves as an input box here; on OK each line of its text box is treated as one
    ''' oligo.
    ''' </summary>
    Public Sub MatchPastedOligos()
        Dim Frm As New Form_Info
        Dim Res As DialogResult
        Res = Frm.ShowDialog()
        If Res = DialogResult.OK AndAlso Not IsNothing(Frm.TextBox_Info.Text) Then
            MatchOligos(Frm.TextBox_Info.Lines)
        End If
    End Sub

    Private Sub Button1_Click_1(ByVal sender As Object, ByVal e As System.EventArgs)
        ArrayOligos.GPRTest()
    End Sub

    Private Sub MM_Tools_SearchForCloned_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Writes a synthetic tab-separated array results file. Names come from the first tab column of
    ''' every input line and are grouped by the text before the first "_". Random groups and random
    ''' spots are then chosen, and one row per name is written with random intensities that depend
    ''' on those choices.
    ''' </summary>
    Private Sub Button1_Click_2(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim MutUCnt As Integer = 43

        Dim FserMean As Integer = 10000
        Dim FserSigma As Integer = 9700

        Dim ApexMid As Integer = 303
        Dim ApexSigma As Integer = 40

        Dim SubMid As Integer = 305
        Dim SubSigma As Integer = 60

        Dim RepMid As Integer = 303
        Dim RepSigma As Integer = 40

        Dim MutSpotCnt As Integer = 86


        Dim Ofl As New OpenFileDialog
        Ofl.Filter = "Text Files (*.txt)|*.txt|GPR Files (*.gpr)|*.gpr|All Files (*.*)|*.*"
        Ofl.FilterIndex = 3
        If Ofl.ShowDialog <> DialogResult.OK Then Exit Sub

        Dim UCnt As Integer 'Use to count distinct spots
        Dim SpotCnt As Integer
        Dim SpotArr() As String
        Dim GeneName As String
        Dim UName As String
        Dim Arr()() As String
        Dim MNs() As Object
        Dim MNs2() As Object
        Dim F635, F532, ColCnt, RowCnt, BlockCnt As Integer
        Dim Rat As Double
        Dim IsApex As Boolean
        Dim IsSub As Boolean

        Dim Rs As New StreamReader(Ofl.FileName)
        Do While Not Rs.EndOfStream
            SpotCnt += 1
            ' Every line is treated as data, and each name must contain "_", because the suffix
            ' after it is read further down.
            GeneName = Split(Rs.ReadLine, vbTab)(0)
            UName = Split(GeneName, "_")(0)
            Dim SpotI As Integer
            If Not IsNothing(SpotArr) Then SpotI = Array.IndexOf(SpotArr, UName) Else SpotI = -1
            If SpotI < 0 Then
                UCnt += 1
                ' SpotArr and Arr grow together by one entry per new group, so the same index
                ' names a group and holds its member names.
                ReDim Preserve SpotArr(UCnt - 1)
                ReDim Preserve Arr(UCnt - 1)
                SpotArr(UCnt - 1) = UName
                SpotI = UCnt - 1
            End If
            If IsNothing(Arr(SpotI)) Then
                ReDim Arr(SpotI)(0)
                Arr(SpotI)(0) = GeneName
            Else
                ' Members are appended in reading order, growing the group's array by one each
                ' time.
                ReDim Preserve Arr(SpotI)(Arr(SpotI).Length)
                Arr(SpotI)(Arr(SpotI).Length - 1) = GeneName
            End If
        Loop

        ' MutUCnt random group numbers (1 to UCnt) and MutSpotCnt random spot numbers (1 to
        ' SpotCnt) are drawn; repeats are possible, so fewer distinct items may be chosen.
        ReDim MNs(MutUCnt - 1)
        For c As Integer = 1 To MutUCnt
            MNs(c - 1) = GetRandomNumber(1, UCnt)
        Next

        ReDim MNs2(MutSpotCnt - 1)
        For c As Integer = 1 To MutSpotCnt
            MNs2(c - 1) = GetRandomNumber(1, SpotCnt)
        Next

        Dim Sfl As New SaveFileDialog
        ' The suggested output sits beside the input, named after it with "_FGPR.gpr" added.
        Sfl.FileName = Path.Combine(Path.GetDirectoryName(Ofl.FileName), Path.GetFileNameWithoutExtension(Ofl.FileName) & "_FGPR.gpr")
        If Sfl.ShowDialog <> DialogResult.OK Then Exit Sub

        Dim Sw As New System.IO.StreamWriter(Sfl.FileName)

        BlockCnt = 1 : ColCnt = 0 : RowCnt = 1

        Dim HeaderStr As String = """Block""" & vbTab & """Column""" & vbTab & """Row""" & vbTab & """Name""" & vbTab & """ID""" & vbTab & """X""" & vbTab & """Y""" & vbTab &
        """Dia.""" & vbTab & """F635 Median""" & vbTab & """F635 Mean""" & vbTab & """F635 SD""" & vbTab & """F635 CV""" & vbTab &
        """B635""" & vbTab & """B635 Median""" & vbTab & """B635 Mean""" & vbTab & """B635 SD""" & vbTab & """B635 CV""" & vbTab &
        """% > B635+1SD""" & vbTab & """% > B635+2SD""" & vbTab & """F635 % Sat.""" & vbTab & """F532 Median""" & vbTab & """F532 Mean""" & vbTab &
        """F532 SD""" & vbTab & """F532 CV""" & vbTab & """B532""" & vbTab & """B532 Median""" & vbTab & """B532 Mean""" & vbTab &
        """B532 SD""" & vbTab & """B532 CV""" & vbTab & """% > B532+1SD""" & vbTab & """% > B532+2SD""" & vbTab &
        """F532 % Sat.""" & vbTab & """Ratio of Medians (635/532)""" & vbTab &
        """Ratio of Means (635/532)""" & vbTab & """Median of Ratios (635/532)""" & vbTab &
        """Mean of Ratios (635/532)""" & vbTab & """Ratios SD (635/532)""" & vbTab &
        """Rgn Ratio (635/532)""" & vbTab & """Rgn R2 (635/532)""" & vbTab & """F Pixels""" & vbTab & """B Pixels""" & vbTab &
        """Circularity""" & vbTab & """Sum of Medians (635/532)""" & vbTab & """Sum of Means (635/532)""" & vbTab &
        """Log Ratio (635/532)""" & vbTab & """F635 Median - B635""" & vbTab & """F532 Median - B532""" & vbTab &
        """F635 Mean - B635""" & vbTab & """F532 Mean - B532""" & vbTab & """F635 Total Intensity""" & vbTab &
        """F532 Total Intensity""" & vbTab & """SNR 635""" & vbTab & """SNR 532""" & vbTab & """Flags""" & vbTab &
        """Normalize""" & vbTab & """Autoflag"""

        ' HeaderBlock supplies the file header and the column title line; the rows below fill its
        ' 56 columns in order.
        Sw.WriteLine(HeaderBlock())
        Dim SpotOffs As Integer = 0
        For UId As Integer = 1 To UCnt
            If Array.IndexOf(MNs, UId) >= 0 Then
                ' For a chosen group, a roll of 1 to 10 decides: below 4 only IsApex, above 8
                ' both, otherwise only IsSub.
                Select Case GetRandomNumber(1, 10)
                    Case Is < 4
                        IsApex = True
                        IsSub = False
                    Case Is > 8
                        IsApex = True
                        IsSub = True
                    Case Else
                        IsApex = False
                        IsSub = True
                End Select
            Else
                IsApex = False
                IsSub = False
            End If
            If Not IsNothing(Arr(UId - 1)) Then
                For SpotI As Integer = 1 To Arr(UId - 1).Length
                    SpotOffs = SpotOffs + 1
                    Dim F532Add As String
                    Dim F635Add As String
                    ' SpotOffs counts rows in output order, which is grouped, not input order. A
                    ' chosen spot gets -100 in one of the two flag columns, picked at random.
                    If Array.IndexOf(MNs2, SpotOffs) >= 0 Then
                        If GetRandomNumber(1, 10) > 5 Then
                            F532Add = "-100"
                            F635Add = "0"
                        Else
                            F532Add = "0"
                            F635Add = "-100"
                        End If
                    Else
                        F532Add = "0"
                        F635Add = "0"
                    End If
                    ' Columns run 1 to 57 and rows 1 to 447: the 58th spot wraps to column 1 of
                    ' row 2, and row 448 starts a new block.
                    ColCnt += 1
                    If ColCnt = 58 Then ColCnt = 1 : RowCnt += 1
                    If RowCnt = 448 Then RowCnt = 1 : BlockCnt += 1

                    GeneName = Arr(UId - 1)(SpotI - 1)
                    ' The "5p" member of an apex-marked group, or the "3p" member of a sub-marked
                    ' group, gets the wide F635 range 300..19700; all others get 245..365. F532 is
                    ' drawn from 263..343 in both cases.
                    Dim KindName As String = Split(GeneName, "_")(1)
                    If (KindName = "5p" AndAlso IsApex) OrElse (KindName = "3p" AndAlso IsSub) Then
                        F635 = GetRandomNumber(FserMean - FserSigma, FserMean + FserSigma) : F532 = GetRandomNumber(ApexMid - ApexSigma, ApexMid + ApexSigma)
                    Else
                        F635 = GetRandomNumber(SubMid - SubSigma, SubMid + SubSigma) : F532 = GetRandomNumber(RepMid - RepSigma, RepMid + RepSigma)
                    End If

                    ' For example, F635 1200 and F532 300 give a ratio of 4.
                    Rat = Math.Round(F635 / F532, 4)

                    Sw.Write(BlockCnt)
                    Sw.Write(vbTab & ColCnt)
                    Sw.Write(vbTab & RowCnt)
                    Sw.Write(vbTab & """" & GeneName & """")
                    Sw.Write(vbTab & """" & "76df025a70d0748672d" & """")
                    ' X, Y, diameter and the background, SD, pixel and derived columns are fixed
                    ' values; only the two intensity pairs, the four ratio columns and the flag
                    ' columns change from row to row.
                    Sw.Write(vbTab & 7980)
                    Sw.Write(vbTab & 8710)
                    Sw.Write(vbTab & 40)
                    Sw.Write(vbTab & F635)
                    Sw.Write(vbTab & F635)
                    Sw.Write(vbTab & 117)
                    Sw.Write(vbTab & 11)
                    Sw.Write(vbTab & 3522)
                    Sw.Write(vbTab & 3522)
                    Sw.Write(vbTab & 3808)
                    Sw.Write(vbTab & 3199)
                    Sw.Write(vbTab & 84)
                    Sw.Write(vbTab & 0)
                    Sw.Write(vbTab & 0)
                    Sw.Write(vbTab & 0)
                    Sw.Write(vbTab & F532)
                    Sw.Write(vbTab & F532)
                    Sw.Write(vbTab & 73)
                    Sw.Write(vbTab & 5)
                    Sw.Write(vbTab & 6465)
                    Sw.Write(vbTab & 6465)
                    Sw.Write(vbTab & 7303)
                    Sw.Write(vbTab & 6472)
                    Sw.Write(vbTab & 88)
                    Sw.Write(vbTab & 0)
                    Sw.Write(vbTab & 0)
                    Sw.Write(vbTab & 0)
                    Sw.Write(vbTab & Rat)
                    Sw.Write(vbTab & Rat)
                    Sw.Write(vbTab & Rat)
                    Sw.Write(vbTab & Rat)
                    Sw.Write(vbTab & 1.046)
                    Sw.Write(vbTab & 0.477)
                    Sw.Write(vbTab & 0.923)
                    Sw.Write(vbTab & 52)
                    Sw.Write(vbTab & 254)
                    Sw.Write(vbTab & 100)
                    Sw.Write(vbTab & -7586)
                    Sw.Write(vbTab & -7608)
                    Sw.Write(vbTab & -1.034)
                    Sw.Write(vbTab & -2489)
                    Sw.Write(vbTab & -5097)
                    Sw.Write(vbTab & -2517)
                    Sw.Write(vbTab & -5091)
                    Sw.Write(vbTab & 52241)
                    Sw.Write(vbTab & 71471)
                    Sw.Write(vbTab & -0.876)
                    Sw.Write(vbTab & -0.916)
                    ' The last three columns are Flags, Normalize and Autoflag: F635Add, 0 and
                    ' F532Add.
                    Sw.Write(vbTab & F635Add)
                    Sw.Write(vbTab & 0)
                    Sw.WriteLine(vbTab & F532Add)
                Next
            End If
        Next

        Rs.Close()
        Sw.Close()

    End Sub

    ''' <summary>
    ''' Returns the header of a text results file. The second line declares 30 header records and 56
    ''' columns; exactly 30 quoted records follow, then a title line with 56 column names.
    ''' </summary>
    Public Function HeaderBlock() As String
        Dim Str As String = "ATF" & vbTab & "1.0" & vbNewLine &
        "30" & vbTab & "56" & vbNewLine &
        """Type=GenePix Results 3""" & vbNewLine &
        """DateTime=2005/10/05 18:30:06""" & vbNewLine &
        """Settings=""" & vbNewLine &
        """GalFile=C:\Documents and Settings\Talretro Lab\Desktop\Evteno_desktop_Rensatra_mess\EBVArray01\NF_EBV_rensaTra01.gal""" & vbNewLine &
        """PixelSize=5""" & vbNewLine &
        """Wavelengths=635" & vbTab & "532""" & vbNewLine &
        """ImageFiles=C:\Documents and Settings\Talretro Lab\Desktop\cssEBV10_05\EBV10_5_medgreen_635.tif 0" & vbTab &
        "C:\Documents and Settings\Talretro Lab\Desktop\cssEBV10_05\EBV10_5_medgreen_532.tif 0""" & vbNewLine &
        """NormalizationMethod=None""" & vbNewLine &
        """NormalizationFactors=1" & vbTab & "1""" & vbNewLine &
        """JpegImage=C:\Documents and Settings\Talretro Lab\Desktop\cssEBV10_05\EBV10_5_medgreen.jpg""" & vbNewLine &
        """StdDev=Type 1""" & vbNewLine &
        """RatioFormulations=W1/W2 (635/532)""" & vbNewLine &
        """FeatureType=Circular""" & vbNewLine &
        """Barcode=""" & vbNewLine &
        """BackgroundSubtraction=LocalFeature""" & vbNewLine &
        """ImageOrigin=7120, 8120""" & vbNewLine &
        """JpegOrigin=7890, 8620""" & vbNewLine &
        """Creator=GenePix Pro 6.0.0.54""" & vbNewLine &
        """Scanner=GenePix 4000B [92483]""" & vbNewLine &
        """FocusPosition=90""" & vbNewLine &
        """Temperature=30.23""" & vbNewLine &
        """LinesAveraged=2""" & vbNewLine &
        """Comment=""" & vbNewLine &
        """PMTGain=580" & vbTab & "420""" & vbNewLine &
        """ScanPower=100" & vbTab & "100""" & vbNewLine &
        """LaserPower=3.57" & vbTab & "4.3""" & vbNewLine &
        """Filters=<Empty>" & vbTab & "<Empty>""" & vbNewLine &
        """ScanRegion=1424,1624,2576,5256""" & vbNewLine &
        """Supplier=CombiMatrix""" & vbNewLine &
        """ArrayRevision=1.0"""

        ' The column title line; its order must match the Write calls in Button1_Click_2.
        Str &= vbNewLine & """Block""" & vbTab & """Column""" & vbTab & """Row""" & vbTab & """Name""" & vbTab & """ID""" & vbTab & """X""" & vbTab & """Y""" & vbTab &
        """Dia.""" & vbTab & """F635 Median""" & vbTab & """F635 Mean""" & vbTab & """F635 SD""" & vbTab & """F635 CV""" & vbTab &
        """B635""" & vbTab & """B635 Median""" & vbTab & """B635 Mean""" & vbTab & """B635 SD""" & vbTab & """B635 CV""" & vbTab &
        """% > B635+1SD""" & vbTab & """% > B635+2SD""" & vbTab & """F635 % Sat.""" & vbTab & """F532 Median""" & vbTab & """F532 Mean""" & vbTab &
        """F532 SD""" & vbTab & """F532 CV""" & vbTab & """B532""" & vbTab & """B532 Median""" & vbTab & """B532 Mean""" & vbTab &
        """B532 SD""" & vbTab & """B532 CV""" & vbTab & """% > B532+1SD""" & vbTab & """% > B532+2SD""" & vbTab &
        """F532 % Sat.""" & vbTab & """Ratio of Medians (635/532)""" & vbTab &
        """Ratio of Means (635/532)""" & vbTab & """Median of Ratios (635/532)""" & vbTab &
        """Mean of Ratios (635/532)""" & vbTab & """Ratios SD (635/532)""" & vbTab &
        """Rgn Ratio (635/532)""" & vbTab & """Rgn R2 (635/532)""" & vbTab & """F Pixels""" & vbTab & """B Pixels""" & vbTab &
        """Circularity""" & vbTab & """Sum of Medians (635/532)""" & vbTab & """Sum of Means (635/532)""" & vbTab &
        """Log Ratio (635/532)""" & vbTab & """F635 Median - B635""" & vbTab & """F532 Median - B532""" & vbTab &
        """F635 Mean - B635""" & vbTab & """F532 Mean - B532""" & vbTab & """F635 Total Intensity""" & vbTab &
        """F532 Total Intensity""" & vbTab & """SNR 635""" & vbTab & """SNR 532""" & vbTab & """Flags""" & vbTab &
        """Normalize""" & vbTab & """Autoflag"""

        Return Str
    End Function


    ''' <summary>
    ''' Setting the current value again does nothing; any other value rescores every hairpin through
    ''' AdjustStringency.
    ''' </summary>
    Public Property Stringency As Double
        Get
            Return _Stringency
        End Get
        Set(ByVal value As Double)
            If value <> _Stringency Then AdjustStringency(value)
        End Set
    End Property

    ''' <summary>
    ''' 0 means no bulge penalty; OpenFile resets it when a new file is read.
    ''' </summary>
    Dim _Stringency As Double = 0.0

    ''' <summary>
    ''' Restores every hairpin's RefScore from OrgRefScore, then subtracts a stringency-weighted
    ''' penalty for each bulge near the apex, clamped at 0, and finally refilters, re-sorts and
    ''' redraws. For example, a bulge with sides 3 and 1 gives BulgeSizeSum 6 and (6 - 1)^1.5 + 1 ≈
    ''' 12.18; at stringency 0.5 that is 6.09, and a SizeDiff of 2 adds 0.5 * ((2 - 1)^3.5 + 1) = 1,
    ''' lowering a score of 40 to about 32.91.
    ''' </summary>
    Public Sub AdjustStringency(ByVal value As Double)
        ' The loop reads the Stringency property, so the new value must be stored before the loop
        ' starts.
        _Stringency = value
        'Minimum distance from bulge end to apex
        Dim BulgeLimit As Integer = 30

        Dim I As Double
        Dim Ipn As Double

        'Penalty curve for large bulges: ((Size * Slope1 + Intercept1) ^ Exponent1) * ExpMult1 + Offset1
        Dim Exponent1 As Single = 1.5
        Dim Slope1 As Single = 1
        Dim Intercept1 As Single = -1
        Dim ExpMult1 As Single = 1
        Dim Offset1 As Single = 1
        'Penalty curve for asymmetric bulges (SizeDiff), same form as above
        Dim Exponent2 As Single = 3.5
        Dim Slope2 As Single = 1
        Dim Intercept2 As Single = -1
        Dim ExpMult2 As Single = 1
        Dim Offset2 As Single = 1

        Dim InnerLargeBulgeCntL As Integer
        Dim InnerLargeBulgeCntR As Integer
        Dim OuterLargeBulgeCntL As Integer
        Dim OuterLargeBulgeCntR As Integer
        Dim SizeDiffCnt As Integer
        Dim InnerDistL As Integer
        Dim InnerDistR As Integer

        Dim LeftDiff As Integer
        Dim RightDiff As Integer
        Dim BulgeSizeSum As Integer

        ' All hairpins are rescored, not only the filtered ones, so a change of filter later still
        ' sees scores that match the current stringency.
        For Each Hp As RensaTraFile.Hairpin In RensaTraFile.Hairpins
            Hp.RefScore = Hp.OrgRefScore
            ' At stringency 0 the original scores are restored and no penalty is applied.
            If Stringency = 0 Then Continue For
            InnerLargeBulgeCntL = 0 : InnerLargeBulgeCntR = 0 : OuterLargeBulgeCntL = 0 : OuterLargeBulgeCntR = 0 : SizeDiffCnt = 0
            I = 0
            If Not IsNothing(Hp.Bulges) Then
                For Each Bulge As HairpinFile.Hairpin.Bulge In Hp.Bulges
                    LeftDiff = Hp.ApexOpenPos - Bulge.LOpen
                    RightDiff = Bulge.RClose - Hp.ApexClosePos

                    ' A bulge counts when its outer edge lies within 30 of the apex on either
                    ' side: with ApexOpenPos 60 and LOpen 35, LeftDiff is 25 and the bulge is
                    ' penalized.
                    If LeftDiff <= BulgeLimit OrElse RightDiff <= BulgeLimit Then
                        'For euk. Pri-miRs large bulges near the ends are ok, so filter out large bulges far from the apex
                        InnerDistL = Hp.ApexOpenPos - Bulge.LClose
                        InnerDistR = Bulge.ROpen - Hp.ApexClosePos

                        ' The larger side is doubled, so a 3/1 bulge counts as size 6.
                        BulgeSizeSum = 2 * Math.Max(Bulge.SizeL, Bulge.SizeR)

                        I = (((BulgeSizeSum * Slope1) + Intercept1) ^ Exponent1) * ExpMult1 + Offset1
                        'Multiply with stringency here!
                        I = Stringency * I

                        'Add Penalty if HP is not symmetric
                        If Bulge.SizeDiff > 0 Then
                            Ipn = (((Bulge.SizeDiff * Slope2) + Intercept2) ^ Exponent2) * ExpMult2 + Offset2
                            I += (Stringency * Ipn)
                            OuterLargeBulgeCntL += Bulge.SizeL
                            OuterLargeBulgeCntR += Bulge.SizeR
                        Else
                            InnerLargeBulgeCntL += Bulge.SizeL
                            InnerLargeBulgeCntR += Bulge.SizeR
                        End If

                        ' Penalties from several bulges add up, and the score never drops below 0.
                        Hp.RefScore = Math.Max(0, Hp.RefScore - I)
                    End If
                Next
            End If

        Next

        ' The filters include a minimum score, so lowered scores can change which hairpins pass;
        ' refiltering, sorting and display run in that order.
        RensaTraFile.FilterHairpins(True)
        SortHairpins()
        ApplyFilter()

    End Sub

    ''' <summary>
    ''' Loads the scorer on first use: from the user settings when text is stored there, otherwise
    ''' from DefStatisticsScorer.txt beside the application, which is then saved into the settings.
    ''' A newly loaded scorer starts with master weight 0. If none is found, a message is shown;
    ''' otherwise the stringency dialog opens.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        If IsNothing(StatScorer) Then
            If My.Settings.StatisticsScorer = "" Then
                Dim defsettfle As String = Path.Combine(My.Application.Info.DirectoryPath, "DefStatisticsScorer.txt")
                If File.Exists(defsettfle) Then
                    StatScorer = My.Computer.FileSystem.ReadAllText(defsettfle)
                    If Not IsNothing(StatScorer) Then
                        My.Settings.StatisticsScorer = StatScorer
                        My.Settings.Save()
                    End If
                End If
            Else
                StatScorer = My.Settings.StatisticsScorer
            End If

            If Not IsNothing(StatScorer) Then
                StatScorer.PenaltyMasterWeight = 0
            End If

        End If

        If IsNothing(StatScorer) Then
            MsgBox("Default settings not found.")
        Else
            Dim Frm As New Form_Stringency
            If Frm.ShowDialog <> DialogResult.OK Then Exit Sub
        End If


    End Sub

End Class
