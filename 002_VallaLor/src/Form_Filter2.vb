''' <summary>
''' Dialog for editing the hairpin filter of a RensaTraFile. On load it reads the file's Filters
''' into FS, stores each current value as text in its combo box's Tag, and runs a check on every
''' box. Each text change calls CheckFilterSettings, which puts an invalid entry back to the Tag
''' value. Apply checks all boxes again, writes the values into FS and calls FilterHairpins(True),
''' while Cancel only sets the dialog result.
''' </summary>
Public Class Form_Filter2

    Public FS As RensaTraFile.HairpinFilter
    Public VMFile As RensaTraFile
    ''' <summary>
    ''' Reentrancy guard: CheckFilterSettings changes Text or SelectedIndex, which raises
    ''' TextChanged again. While this is True, those nested calls exit at once and return False.
    ''' </summary>
    Public FiltIni As Boolean

    ''' <summary>
    ''' The filter settings are read only in the Load handler, so VMF must be set before the form is
    ''' shown.
    ''' </summary>
    Public Sub New(ByRef VMF As RensaTraFile)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        VMFile = VMF
    End Sub


    Private Sub Button_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button_Apply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Apply.Click
        ' Apply stops at the first invalid box and the dialog stays open. That box has already
        ' been put back to its Tag value.
        For Each actBox In ComboBoxes()
            If Not CheckFilterSettings(actBox) Then
                Exit Sub
            End If
        Next
        FS.MinSize = ComboBox_Filt_MinSize.Text
        FS.MaxSize = ComboBox_Filt_MaxSize.Text
        FS.MinRScore = ComboBox_Filt_Score.Text
        FS.MinWinCnt = ComboBox_Filt_WinCnt.Text
        FS.Orientation = ComboBox_Filt_Orient.SelectedIndex
        ' Only RepHPs comes from the dialog. MainHPs is set on and SubHPs off on every Apply.
        FS.MainHPs = True
        FS.RepHPs = CB_FiltRep.Checked
        FS.SubHPs = False
        VMFile.FilterHairpins(True)
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub


    Private Sub Form_Filter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FS = VMFile.Filters
        ResetControls()
    End Sub

    Private Sub ResetControls()
        ' Tag keeps the accepted text, which is the fallback for invalid input.
        ComboBox_Filt_MinSize.Tag = FS.ToText(RensaTraFile.HairpinFilter.ValueType.MinSize)
        ComboBox_Filt_MaxSize.Tag = FS.ToText(RensaTraFile.HairpinFilter.ValueType.MaxSize)
        ComboBox_Filt_Score.Tag = FS.ToText(RensaTraFile.HairpinFilter.ValueType.MinRScore)
        ComboBox_Filt_WinCnt.Tag = FS.ToText(RensaTraFile.HairpinFilter.ValueType.MinWinCnt)
        ComboBox_Filt_Orient.Tag = FS.Orientation
        CB_FiltRep.Checked = FS.RepHPs

        ' An empty or invalid box fails the check and gets its Tag value, so this loop is what
        ' fills the controls at startup.
        For Each actBox In ComboBoxes()            ' Doof, initialisieren aller Daten!
            CheckFilterSettings(actBox)
        Next
    End Sub

    Private Function ComboBoxes() As ComboBox()
        Return New ComboBox() {ComboBox_Filt_Orient, ComboBox_Filt_MinSize, ComboBox_Filt_MaxSize, ComboBox_Filt_Score, ComboBox_Filt_WinCnt}
    End Function


    Private Sub ComboBox_Filt_Score_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Filt_Score.TextChanged
        CheckFilterSettings(sender)
    End Sub

    Private Sub ComboBox_Filt_WinCnt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Filt_WinCnt.TextChanged
        CheckFilterSettings(sender)
    End Sub

    Private Sub ComboBox_Filt_MinSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Filt_MinSize.TextChanged
        CheckFilterSettings(sender)
    End Sub

    Private Sub ComboBox_Filt_MaxSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Filt_MaxSize.TextChanged
        CheckFilterSettings(sender)
    End Sub

    Private Sub ComboBox_Filt_Orient_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Filt_Orient.TextChanged
        CheckFilterSettings(sender)
    End Sub

    ''' <summary>
    ''' Returns False when the box was reset. "Any" and "0" are accepted, and "0" selects list entry
    ''' 0. Positive numbers are kept, so "2.5" is accepted, but "-3" or "abc" reverts to Tag.
    ''' </summary>
    Private Function CheckFilterSettings(ByVal sender As ComboBox) As Boolean
        If FiltIni Then Exit Function
        FiltIni = True
        CheckFilterSettings = True
        If sender Is ComboBox_Filt_Orient Then
            If ComboBox_Filt_Orient.SelectedIndex < 0 Then
                ComboBox_Filt_Orient.SelectedIndex = CType(ComboBox_Filt_Orient.Tag, Integer)
                CheckFilterSettings = False
            End If
        Else
            If sender.Text <> "Any" Then            ' Check, if entered Text is valid
                If sender.Text = "0" Then
                    sender.SelectedIndex = 0
                    CheckFilterSettings = True
                ElseIf IsNumeric(sender.Text) Then
                    If Val(sender.Text) <= 0 Then
                        sender.Text = sender.Tag
                        CheckFilterSettings = False
                    End If
                Else
                    sender.Text = sender.Tag
                    CheckFilterSettings = False
                End If
            End If
        End If
        ' Release the guard so later user edits are checked again.
        FiltIni = False
    End Function
End Class
