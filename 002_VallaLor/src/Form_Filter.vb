''' <summary>
''' Dialog that edits the hairpin filter settings of a RensaTraFile. On load it takes VMFile.Filters
''' into FS, saves each current value in its combo box's Tag as a fallback, and fills the controls.
''' Every text edit runs CheckFilterSettings, which puts back the saved value when an entry is
''' unusable. Apply checks all five combo boxes, copies the control values into FS, calls
''' VMFile.FilterHairpins(True) and closes with OK.
''' </summary>
Public Class Form_Filter
    Public VMFile As RensaTraFile
    ''' <summary>
    ''' Nothing until Form_Filter_Load assigns it, so the dialog must be shown before FS is used.
    ''' </summary>
    Public FS As RensaTraFile.HairpinFilter
    Public Sub New(ByRef VMF As RensaTraFile)
        '--- this call is required by the windows form designer
        Me.InitializeComponent()

        '--- add any initialization after the initializecomponent() call
        VMFile = VMF
    End Sub

    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button_Apply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Apply.Click
        For Each ctrl In ComboBoxes()
            ' A False result means an entry was just reverted, so the dialog stays open to show
            ' the restored value.
            If Not CheckFilterSettings(ctrl) Then Exit Sub
        Next
        FS.MinSize = ComboBox_Filt_MinSize.Text
        FS.MaxSize = ComboBox_Filt_MaxSize.Text
        FS.MinRScore = ComboBox_Filt_Score.Text
        FS.MinWinCnt = ComboBox_Filt_WinCnt.Text
        ' Orientation is stored as the list position, so the combo box items must stay in the
        ' order the filter expects.
        FS.Orientation = ComboBox_Filt_Orient.SelectedIndex
        FS.MainHPs = CB_FiltMain.Checked
        FS.RepHPs = CB_FiltRep.Checked
        FS.SubHPs = CB_FiltSub.Checked

        VMFile.FilterHairpins(True)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Form_Filter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FS = VMFile.Filters
        ResetControls()
    End Sub

    Private Sub ResetControls()
        ' Each Tag keeps the last accepted value, which CheckFilterSettings writes back when an
        ' entry is rejected.
        ComboBox_Filt_MinSize.Tag = FS.ToText(RensaTraFile.HairpinFilter.ValueType.MinSize)
        ComboBox_Filt_MaxSize.Tag = FS.ToText(RensaTraFile.HairpinFilter.ValueType.MaxSize)
        ComboBox_Filt_Score.Tag = FS.ToText(RensaTraFile.HairpinFilter.ValueType.MinRScore)
        ComboBox_Filt_WinCnt.Tag = FS.ToText(RensaTraFile.HairpinFilter.ValueType.MinWinCnt)
        ComboBox_Filt_Orient.Tag = FS.Orientation

        CB_FiltMain.Checked = FS.MainHPs
        CB_FiltRep.Checked = FS.RepHPs
        CB_FiltSub.Checked = FS.SubHPs

        For Each ctrl In ComboBoxes()
            CheckFilterSettings(ctrl)
        Next
    End Sub

    Private Function ComboBoxes() As ComboBox()
        ' VB array bounds are inclusive, so ctrl(4) holds five boxes, indexes 0 to 4.
        Dim ctrl(4) As ComboBox
        ctrl(0) = ComboBox_Filt_Orient
        ctrl(1) = ComboBox_Filt_MinSize
        ctrl(2) = ComboBox_Filt_MaxSize
        ctrl(3) = ComboBox_Filt_Score
        ctrl(4) = ComboBox_Filt_WinCnt
        Return ctrl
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

    Public FiltIni As Boolean
    Private Function CheckFilterSettings(ByVal sender As Windows.Forms.ComboBox) As Boolean
        ' Setting Text or SelectedIndex below raises TextChanged, which calls this function again;
        ' the flag makes that nested call return False at once instead of recursing.
        If FiltIni = True Then Exit Function
        FiltIni = True

        Dim OK As Boolean = True
        If sender Is ComboBox_Filt_Orient Then
            If ComboBox_Filt_Orient.SelectedIndex < 0 Then
                ' With no item selected, the saved orientation index is restored and the check
                ' fails.
                ComboBox_Filt_Orient.SelectedIndex = ComboBox_Filt_Orient.Tag
                OK = False
            End If
        Else
            If Not sender.Text = "Any" Then
                ' Typing "0" selects list item 0 and is accepted.
                If sender.Text = "0" Then
                    sender.SelectedIndex = 0
                    OK = True
                ElseIf IsNumeric(sender.Text) Then
                    ' A numeric entry such as "-3" or "0.0" is reverted to the Tag value, while
                    ' "2.5" passes unchanged.
                    If Val(sender.Text) <= 0 Then
                        sender.Text = sender.Tag
                        OK = False
                    End If
                Else
                    ' Text that is neither "Any" nor numeric, such as "abc", is also reverted.
                    sender.Text = sender.Tag
                    OK = False
                End If
            End If
        End If
        FiltIni = False
        Return OK
    End Function
End Class
