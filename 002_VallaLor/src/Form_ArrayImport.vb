' Lets the user choose the header line and the identifier columns of a tab-separated results file
' before it is imported. ReadLines loads the file in pages of at most MaxLineCnt lines into a grid
' whose first column holds the 1-based file line number. It then guesses a header line and passes
' that row to SelectHeaderRow, which fills the checked list with the column names taken from the
' raw line. The spin box holds file line numbers, while HeaderLine holds the 1-based row within
' the current page until Button_Next_Click adds the offset back. Ini is set while code changes
' controls, so that SelectHeaderRow and SelectHeaderColumn ignore those changes.
Imports System.IO

Public Class Form_ArrayImport

    Public ResultsFile As String
    ''' <summary>
    ''' Raw text of the current page; index 0 is file line LineOffset + 1, so a page row number
    ''' minus one indexes this array.
    ''' </summary>
    Public Lines() As String
    ''' <summary>
    ''' Count of file lines skipped before the current page; it only changes after a page with at
    ''' least one line has been read.
    ''' </summary>
    Public LineOffset As Integer
    Public LineCnt As Integer
    ''' <summary>
    ''' Page size; ReadPreviousLines also steps back by this amount.
    ''' </summary>
    Public MaxLineCnt As Integer = 500
    Public ColCnt As Integer
    ''' <summary>
    ''' The last run of lines with equal tab counts must reach this length for ReadLines to propose
    ''' the run's first line as the header.
    ''' </summary>
    Public MinDataLineCnt As Integer = 100


    ''' <summary>
    ''' While True, SelectHeaderRow and SelectHeaderColumn return at once, so changes made by code
    ''' do not re-run header selection.
    ''' </summary>
    Public Ini As Boolean

    ''' <summary>
    ''' Thirteen column names kept with their double quotes; SelectHeaderRow looks each one up first
    ''' quoted, then unquoted.
    ''' </summary>
    Public GPRHeaders(12) As String

    ''' <summary>
    ''' Zero-based field indices of the Flags and Autoflag columns in the header line; Nothing
    ''' unless the file has a .gpr extension and has at least one of them.
    ''' </summary>
    Public FlagTabs() As Integer = Nothing

    '' the following two arrays contain the index of the column in the imported file and the corresponding name
    Public ID_Indices() As Integer
    ''' <summary>
    ''' Both arrays are filled in ascending column order by Button_Next_Click.
    ''' </summary>
    Public ID_Names() As String

    '' the following two are the only editable parameters
    Public HeaderLine As Integer
    ''' <summary>
    ''' HeaderLine is a 1-based row of the current page until Button_Next_Click turns it into a file
    ''' line number.
    ''' </summary>
    Public HeaderContainsData As Boolean = False


    Private Sub Form_ArrayImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        GPRHeaders(0) = """Name"""
        GPRHeaders(1) = """F635 Median"""
        GPRHeaders(2) = """F635 Mean"""
        GPRHeaders(3) = """F532 Median"""
        GPRHeaders(4) = """F532 Mean"""
        GPRHeaders(5) = """Ratio of Medians (635/532)"""
        GPRHeaders(6) = """Ratio of Means (635/532)"""
        GPRHeaders(7) = """Median of Ratios (635/532)"""
        GPRHeaders(8) = """Mean of Ratios (635/532)"""
        GPRHeaders(9) = """F635 Median - B635"""
        GPRHeaders(10) = """F532 Median - B532"""
        GPRHeaders(11) = """F635 Mean - B635"""
        GPRHeaders(12) = """F532 Mean - B532"""

        ' LineOffset and LineCnt are both still zero here, so this reads the first page from the
        ' start of the file; ResultsFile must be set before the form loads.
        Call ReadNextLines()


    End Sub

    ''' <summary>
    ''' Setting HeaderLine to 0 makes SelectHeaderRow treat any row as new and skip un-highlighting
    ''' a row that no longer exists.
    ''' </summary>
    Public Sub ResetAll()

        Lines = Nothing
        LineCnt = 0

        HeaderLine = 0

        DataGridView1.Rows.Clear()
        DataGridView1.Columns.Clear()

    End Sub

    ''' <summary>
    ''' NewLineOffset is the number of file lines to skip; the page, spin-box range and proposed
    ''' header change only if at least one line follows them.
    ''' </summary>
    Public Sub ReadLines(Optional ByVal NewLineOffset As Long = 0)

        If Not File.Exists(ResultsFile) Then
            MsgBox("File not found!", MsgBoxStyle.Exclamation)
            Me.Close()
            Exit Sub
        End If


        Dim MinDataColumnCnt As Integer
        Dim MinDataCol As Integer
        Dim MinDataLine As Integer

        Dim StreamRdr As StreamReader = New StreamReader(ResultsFile)

        Dim T As Integer

        ' Skipping past the end returns before ResetAll, so the current page stays shown.
        For T = 1 To NewLineOffset
            If StreamRdr.EndOfStream Then
                StreamRdr.Close()
                Exit Sub
            End If
            StreamRdr.ReadLine()
        Next T

        Dim ThisCols() As String
        Dim ThisColCnt As Integer
        MinDataColumnCnt = 0
        MinDataCol = 0
        MinDataLine = 0

        Dim ThisLine As String

        ThisLine = ""

        If StreamRdr.EndOfStream = False Then

            Button_NextLines.Enabled = True


            Call ResetAll()


            ' At most MaxLineCnt lines are read; if exactly that many remain, Next stays enabled
            ' and the following click finds no line and disables it.
            While LineCnt <> MaxLineCnt


                If StreamRdr.EndOfStream Then
                    Button_NextLines.Enabled = False
                    Exit While
                End If

                ThisLine = StreamRdr.ReadLine

                LineCnt += 1
                ReDim Preserve Lines(0 To LineCnt - 1)

                Lines(LineCnt - 1) = ThisLine

                ThisCols = Split(CStr(NewLineOffset + LineCnt) & vbTab & ThisLine, vbTab)
                ThisColCnt = ThisCols.Length - 2

                ' Rows can be wider than any earlier row, so columns are added until this row
                ' fits.
                Do Until DataGridView1.ColumnCount >= ThisCols.Length
                    DataGridView1.Columns.Add("Column" & DataGridView1.ColumnCount, "Column" & DataGridView1.ColumnCount)
                Loop

                DataGridView1.Rows.Add(ThisCols)

                ' Tracks the run of consecutive lines with the same non-zero tab count:
                ' MinDataLine is the run's first page row and MinDataCol its length; a line
                ' without tabs ends any run.
                If ThisColCnt > 0 Then

                    If ThisColCnt <> MinDataColumnCnt Then
                        MinDataColumnCnt = ThisColCnt
                        MinDataLine = LineCnt
                        MinDataCol = 1
                    ElseIf ThisColCnt = MinDataColumnCnt Then
                        MinDataCol += 1
                    End If

                Else
                    MinDataCol = 0
                    MinDataLine = 0
                    MinDataColumnCnt = 0
                End If

            End While


            ' Sorting is turned off so that grid row positions keep matching Lines and page row
            ' numbers.
            For Each Col As DataGridViewColumn In Me.DataGridView1.Columns
                Col.SortMode = DataGridViewColumnSortMode.NotSortable
            Next Col


            Me.DataGridView1.Columns(0).Width = 30
            Me.DataGridView1.Columns(0).HeaderText = "#"

        Else
            ' No line follows the offset, so the page and header shown stay as they are.
            Button_NextLines.Enabled = False
            StreamRdr.Close()
            Exit Sub
        End If

        StreamRdr.Close()

        LineOffset = CInt(NewLineOffset)

        ' The spin box works in file line numbers, e.g. offset 500 with 500 lines allows 501 to
        ' 1000.
        NumericUpDown_HeaderLine.Minimum = LineOffset + 1
        NumericUpDown_HeaderLine.Maximum = LineOffset + LineCnt


        If LineOffset > 1 Then
            Button_PreviousLines.Enabled = True
        Else
            Button_PreviousLines.Enabled = False

        End If

        ' go to first line with enough colums with data
        If MinDataCol < MinDataLineCnt Then
            ' Only the run that includes the last line counts; e.g. 31 preamble lines, then a
            ' header and 468 data lines with 40 tabs each give a run starting at row 32 of length
            ' 469, so 32 is proposed, whereas a last line with no tabs resets the run and falls
            ' back to row 1.
            MinDataLine = 1
        End If

        ' Ini blocks the ValueChanged handler here; the explicit call below then selects the
        ' header exactly once, even when the value did not change.
        Ini = True
        NumericUpDown_HeaderLine.Value = MinDataLine + LineOffset
        Ini = False

        Call NumericUpDown_HeaderLineValueChanged(Me, Nothing)

    End Sub

    Public Sub ReadNextLines()
        Dim NewLineOffset As Integer
        NewLineOffset = LineOffset + LineCnt
        Call ReadLines(NewLineOffset)
    End Sub

    Public Sub ReadPreviousLines()
        Dim NewLineOffset As Integer
        ' Clamped at 0, e.g. offset 300 goes back to the start of the file.
        NewLineOffset = LineOffset - MaxLineCnt
        If NewLineOffset < 0 Then NewLineOffset = 0
        Call ReadLines(NewLineOffset)
    End Sub

    ''' <summary>
    ''' Counts matches of AChar, resuming one character after the start of the previous match, so
    ''' matches may overlap: "aaa" with "aa" gives 2. An empty Str gives 0.
    ''' </summary>
    Public Function CountChars(ByVal Str As String, ByVal AChar As String) As Integer
        Dim CharCnt As Integer
        Dim ThisIndex As Integer = -1

        Do While ThisIndex < Str.Length - 1
            If Str.IndexOf(AChar, ThisIndex + 1) >= 0 Then
                ThisIndex = Str.IndexOf(AChar, ThisIndex + 1)
                CharCnt += 1
            Else
                Exit Do
            End If
        Loop

        Return CharCnt

    End Function


    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub NumericUpDown_HeaderLineValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown_HeaderLine.ValueChanged

        Dim NewRow As Integer
        ' Converts the file line number to a page row, e.g. 532 with offset 500 gives row 32.
        NewRow = NumericUpDown_HeaderLine.Value - LineOffset

        '' get column name from array data
        Call SelectHeaderRow(NewRow, Me.NumericUpDown_HeaderLine)


    End Sub

    Public Sub SelectHeaderCell(ByVal Sender As ComboBox)

        ' Adds one because grid column 0 holds the line number; no selection (-1) maps to column
        ' 0.
        Call SelectHeaderColumn(Sender.SelectedIndex + 1, Sender)

    End Sub

    Public Sub SelectHeaderRow(ByVal RowNum As Integer, ByVal sender As Object)

        If Ini = True Then Exit Sub

        Dim CurrentRows As Integer
        CurrentRows = Me.DataGridView1.Rows.Count

        If RowNum > 0 Then
            If RowNum <= CurrentRows Then


                ' Reselecting the current header does nothing, which keeps the user's ticks.
                If HeaderLine <> RowNum Then


                    CheckedListBox_Identifiers.Items.Clear()

                    If HeaderLine > 0 Then
                        If HeaderLine <= CurrentRows Then
                            ' The old header row loses its highlight only if it is still within
                            ' the grid.
                            Me.DataGridView1.Rows(HeaderLine - 1).DefaultCellStyle = Nothing
                        End If
                    End If


                    HeaderLine = RowNum

                    Dim aStyle As New DataGridViewCellStyle()
                    aStyle.BackColor = Color.Pink


                    Me.DataGridView1.Rows(HeaderLine - 1).DefaultCellStyle = aStyle
                    ' Making a cell of the header row current scrolls that row into view.
                    Me.DataGridView1.CurrentCell = Me.DataGridView1.Rows(HeaderLine - 1).Cells(0)


                    ' get column names from corresponding line in Lines()

                    If Not IsNothing(Lines) Then

                        If HeaderLine <= Me.Lines.Length Then

                            Dim AllHeaders() As String


                            Dim SourceLine As String
                            SourceLine = Me.Lines(HeaderLine - 1)

                            ' The list items are the raw tab-separated fields, so an item's index
                            ' equals its zero-based column index in the file.
                            AllHeaders = Split(SourceLine, vbTab)

                            Me.CheckedListBox_Identifiers.Items.AddRange(AllHeaders)
                            Ini = True
                            For HeaderIndex As Integer = 0 To CheckedListBox_Identifiers.Items.Count - 1
                                Me.CheckedListBox_Identifiers.SetItemChecked(HeaderIndex, True)
                            Next HeaderIndex
                            Ini = False
                            Call CheckValidSelections()

                            ' A header with an F635 Mean column, quoted or not, triggers a GPR
                            ' preset.
                            If Array.IndexOf(AllHeaders, """F635 Mean""") >= 0 OrElse Array.IndexOf(AllHeaders, "F635 Mean") >= 0 Then
                                '' initialize array to GPRHeader indices
                                Dim GPRHeaderIndices(14) As Integer

                                ' Only slots 0 to 12 are filled; -1 means that name is absent in
                                ' both forms.
                                For ThisHIndex As Integer = 0 To GPRHeaders.Length - 1
                                    GPRHeaderIndices(ThisHIndex) = Me.CheckedListBox_Identifiers.Items.IndexOf(GPRHeaders(ThisHIndex))
                                    If GPRHeaderIndices(ThisHIndex) < 0 Then
                                        GPRHeaderIndices(ThisHIndex) = Me.CheckedListBox_Identifiers.Items.IndexOf(GPRHeaders(ThisHIndex).Replace("""", ""))
                                    End If
                                Next ThisHIndex


                                ' The preset applies only if Name, F635 Mean and F532 Mean were
                                ' all found; then only the GPR columns that were found stay
                                ' checked.
                                If GPRHeaderIndices(0) > -1 AndAlso GPRHeaderIndices(2) > -1 AndAlso GPRHeaderIndices(4) > -1 Then
                                    Call Me.UnselectAllIdentifiers()
                                    Ini = True
                                    For ThisHIndex As Integer = 0 To GPRHeaders.Length - 1
                                        If GPRHeaderIndices(ThisHIndex) > -1 Then
                                            Me.CheckedListBox_Identifiers.SetItemChecked(GPRHeaderIndices(ThisHIndex), True)
                                        End If
                                    Next ThisHIndex
                                    Ini = False
                                    Call CheckValidSelections()
                                End If


                            End If

                            Dim ThisIndex As Integer

                            ' Cleared first so that a previous header choice leaves no stale
                            ' indices.
                            FlagTabs = Nothing

                            ' The extension comparison ignores case. FlagTabs ends up with
                            ' Flags first and Autoflag second when both exist, as file column
                            ' indices.
                            If LCase(Path.GetExtension(ResultsFile)) = ".gpr" Then
                                ThisIndex = Array.IndexOf(AllHeaders, """Flags""")
                                If ThisIndex < 0 Then ThisIndex = Array.IndexOf(AllHeaders, "Flags")
                                If ThisIndex >= 0 Then
                                    ReDim FlagTabs(0)
                                    FlagTabs(0) = ThisIndex
                                End If

                                ThisIndex = Array.IndexOf(AllHeaders, """Autoflag""")
                                If ThisIndex < 0 Then ThisIndex = Array.IndexOf(AllHeaders, "Autoflag")
                                If ThisIndex >= 0 Then
                                    If IsNothing(FlagTabs) Then
                                        ReDim FlagTabs(0)
                                        FlagTabs(0) = ThisIndex
                                    Else
                                        ReDim Preserve FlagTabs(0 To 1)
                                        FlagTabs(1) = ThisIndex
                                    End If
                                End If

                            End If

                        End If
                    End If

                End If


            End If
        End If


    End Sub

    Public Sub SelectHeaderColumn(ByVal ColNum As Integer, ByVal sender As Object)

        ' Nothing is marked until a header row has been chosen and it is still within the grid.
        If Ini = True Then Exit Sub

        ' only mark first identifier row
        If HeaderLine >= 1 Then
            If HeaderLine > Me.DataGridView1.RowCount Then Exit Sub

            If ColNum >= 0 Then
                If ColNum <= Me.DataGridView1.Columns.Count Then

                    Me.DataGridView1.CurrentCell = Me.DataGridView1.Rows(HeaderLine - 1).Cells(ColNum)

                End If
            End If
        End If

    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub Button_NextLines_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_NextLines.Click
        Call ReadNextLines()
    End Sub

    Private Sub Button_PreviousLines_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_PreviousLines.Click
        Call ReadPreviousLines()
    End Sub

    Private Sub Button_SelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_SelectAll.Click
        Call SelectAllIdentifiers()
    End Sub

    Private Sub Button_UnselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_UnselectAll.Click
        Call UnselectAllIdentifiers()
    End Sub

    ''' <summary>
    ''' Ini stays set while the ticks change; CheckValidSelections then updates the buttons once.
    ''' </summary>
    Public Sub SelectAllIdentifiers()
        Ini = True
        For HeaderIndex As Integer = 0 To CheckedListBox_Identifiers.Items.Count - 1
            Me.CheckedListBox_Identifiers.SetItemChecked(HeaderIndex, True)
        Next HeaderIndex
        Ini = False
        Call CheckValidSelections()
    End Sub

    Public Sub UnselectAllIdentifiers()
        Ini = True
        For HeaderIndex As Integer = 0 To CheckedListBox_Identifiers.Items.Count - 1
            Me.CheckedListBox_Identifiers.SetItemChecked(HeaderIndex, False)
        Next HeaderIndex
        Ini = False
        Call CheckValidSelections()
    End Sub

    Private Sub CheckedListBox_Identifiers_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedListBox_Identifiers.ItemCheck

    End Sub

    Private Sub CheckedListBox_Identifiers_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckedListBox_Identifiers.MouseUp
        ' Keeps the Next button in step after the user ticks items with the mouse.
        Call CheckValidSelections()
    End Sub

    Private Sub CheckedListBox_Identifiers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox_Identifiers.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' With fewer than two columns the identifier group is disabled; otherwise Next is enabled only
    ''' when at least two columns are checked.
    ''' </summary>
    Public Sub CheckValidSelections()

        If Me.CheckedListBox_Identifiers.Items.Count < 2 Then
            Me.GroupBox_Identifiers.Enabled = False

        Else

            If Me.CheckedListBox_Identifiers.CheckedItems.Count < 2 Then
                Me.Button_Next.Enabled = False
            Else
                Me.Button_Next.Enabled = True
            End If


            GroupBox_Identifiers.Enabled = True
        End If


    End Sub

    Private Sub Button_Next_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Next.Click

        Dim ChkDex, ii As Integer
        ii = 0

        ' Needs at least two checked columns; otherwise no result fields are set and the form
        ' stays open.
        If CheckedListBox_Identifiers.CheckedItems.Count >= 2 Then
            ReDim ID_Names(0 To CheckedListBox_Identifiers.CheckedItems.Count - 1)
            ReDim ID_Indices(0 To CheckedListBox_Identifiers.CheckedItems.Count - 1)

            ' CheckedIndices runs in ascending order, so ID_Indices is sorted and ID_Names follows
            ' it.
            For Each ChkDex In CheckedListBox_Identifiers.CheckedIndices
                ii += 1
                ID_Indices(ii - 1) = ChkDex
                ID_Names(ii - 1) = CheckedListBox_Identifiers.Items(ChkDex)
            Next ChkDex

            HeaderContainsData = CheckBox_HeaderData.Checked

            '' if necessary: correct for offset
            HeaderLine = HeaderLine + LineOffset

            ' HeaderLine now holds a file line number, e.g. row 32 on a page with offset 500
            ' becomes 532; setting DialogResult closes the form.
            Me.DialogResult = Windows.Forms.DialogResult.OK

        End If

    End Sub

    Private Sub DataGridView1_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick

        ' A click on the column header row gives RowIndex -1 and is ignored.
        If e.RowIndex < 0 Then Exit Sub

        Dim NewRow As Integer
        NewRow = e.RowIndex + 1
        ' Setting the spin box raises ValueChanged, which selects the clicked row as the header,
        ' e.g. RowIndex 31 with offset 500 gives 532.
        NumericUpDown_HeaderLine.Value = NewRow + LineOffset

    End Sub

End Class
