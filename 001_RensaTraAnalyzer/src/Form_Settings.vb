''' <summary>
''' Settings dialog that edits three maximum-length values and a batch size, all held in shared
''' settings variables outside this class. On load it reads a default settings array into the DF_
''' fields and then fills the controls from the values currently in use. Default refills the
''' controls from the DF_ fields, and Reset refills them from the current values. Each text box is
''' range-checked when it loses focus and reverts to the current value if the entry is rejected. OK
''' copies the boxes back into the shared values and calls Write_ProcSett, while Cancel closes
''' without copying anything.
''' </summary>
Public Class Form_Settings

    Public Ini3 As Boolean
    ''' <summary>
    ''' Defaults taken from elements 0 to 3 of the array read in Form_Settings_Load; they are
    ''' declared without a type, so they are Object and are compared and assigned late bound.
    ''' </summary>
    Dim DF_ScoreMaxLen
    Dim DF_RepMaxLen
    Dim DF_SubMaxLen
    Dim DF_BatchSize

    Private Sub TB_BatchSize_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_BatchSize.Leave

        ' IsNumeric rejects text such as "12a", which Val alone would read as 12; the accepted
        ' range is 1 to 100 inclusive.
        If IsNumeric(TB_BatchSize.Text) = False OrElse Val(TB_BatchSize.Text) < 1 OrElse Val(TB_BatchSize.Text) > 100 Then
            MsgBox("Invalid Entry: Value must be numeric and between 10 and 100")
            ' Reverts to the stored batch size, or to 20 when the stored value is 0 (automatic
            ' mode); focus and selection then return so the user can retype.
            TB_BatchSize.Text = IIf(Set_BatchSize = 0, 20, Set_BatchSize)
            TB_BatchSize.Focus()
            TB_BatchSize.Select(0, TB_BatchSize.Text.Length)
        End If
    End Sub

    Private Sub CB_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_Ok.Click


        ' The boxes are copied without rechecking, so the range checks live only in the Leave
        ' handlers.
        Set_ScoreLenMax = Val(TB_ScoreMaxLen.Text)
        Set_RepLenMax = Val(TB_RepMaxLen.Text)
        Set_SubLenMax = Val(TB_SubMaxLen.Text)

        ' A batch size of 0 marks automatic mode, and LoadCurrent reads a 0 back by checking
        ' RB_BatchAutomatic.
        If RB_BatchManual.Checked = True Then
            Set_BatchSize = Val(TB_BatchSize.Text)
        Else
            Set_BatchSize = 0
        End If


        ' The values are written before DialogResult is set, because setting it closes the modal
        ' dialog.
        Write_ProcSett(False)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub CB_Def_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_Def.Click
        LoadDefault()
    End Sub


    Private Sub Form_Settings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim DefSett As Object
        ' The array must have at least four elements (indexes 0 to 3).
        DefSett = Read_SetArr(SettProc_DefPath)
        DF_ScoreMaxLen = DefSett(0)
        DF_RepMaxLen = DefSett(1)
        DF_SubMaxLen = DefSett(2)
        DF_BatchSize = DefSett(3)

        ' The dialog opens showing the values in use, not the defaults.
        LoadCurrent()

    End Sub

    Private Sub LoadDefault()
        ' In automatic mode any text already in the box is kept, and 20 is filled in only when the
        ' box is empty, so a manual value is ready if the user switches modes.
        If DF_BatchSize = 0 Then
            RB_BatchAutomatic.Checked = True
            If TB_BatchSize.Text = "" Then
                TB_BatchSize.Text = 20
            End If
        Else
            RB_BatchManual.Checked = True
            TB_BatchSize.Text = DF_BatchSize
        End If

        TB_RepMaxLen.Text = DF_RepMaxLen
        TB_SubMaxLen.Text = DF_SubMaxLen
        TB_ScoreMaxLen.Text = DF_ScoreMaxLen
    End Sub

    Private Sub LoadCurrent()
        If Set_BatchSize = 0 Then
            RB_BatchAutomatic.Checked = True
            If TB_BatchSize.Text = "" Then
                TB_BatchSize.Text = 20
            End If
        Else
            RB_BatchManual.Checked = True
            TB_BatchSize.Text = Set_BatchSize
        End If

        TB_RepMaxLen.Text = Set_RepLenMax
        TB_SubMaxLen.Text = Set_SubLenMax
        TB_ScoreMaxLen.Text = Set_ScoreLenMax
    End Sub

    ''' <summary>
    ''' Called from RB_BatchAutomatic's CheckedChanged, so the batch box is disabled whenever
    ''' automatic mode is checked.
    ''' </summary>
    Private Sub RBCheck()
        If RB_BatchAutomatic.Checked = True Then
            TB_BatchSize.Enabled = False
        Else
            TB_BatchSize.Enabled = True
        End If
    End Sub

    Private Sub CB_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_Cancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


    Private Sub TB_ScoreMaxLen_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_ScoreMaxLen.Leave
        ' Accepts 30 to 200 inclusive; for example, "250" or "abc" is rejected and the box reverts
        ' to Set_ScoreLenMax.
        If IsNumeric(TB_ScoreMaxLen.Text) = False OrElse Val(TB_ScoreMaxLen.Text) < 30 OrElse Val(TB_ScoreMaxLen.Text) > 200 Then
            MsgBox("Invalid Entry: Value must be numeric and between 30 and 200")
            TB_ScoreMaxLen.Text = Set_ScoreLenMax
            TB_ScoreMaxLen.Focus()
            TB_ScoreMaxLen.Select(0, TB_ScoreMaxLen.Text.Length)
        End If
    End Sub


    Private Sub TB_SubMaxLen_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_SubMaxLen.Leave
        ' The check is the same as for the score box, with a reverted value of Set_SubLenMax.
        If IsNumeric(TB_SubMaxLen.Text) = False OrElse Val(TB_SubMaxLen.Text) < 30 OrElse Val(TB_SubMaxLen.Text) > 200 Then
            MsgBox("Invalid Entry: Value must be numeric and between 30 and 200")
            TB_SubMaxLen.Text = Set_SubLenMax
            TB_SubMaxLen.Focus()
            TB_SubMaxLen.Select(0, TB_SubMaxLen.Text.Length)
        End If
    End Sub

    Private Sub TB_RepMaxLen_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_RepMaxLen.Leave
        ' The check is the same as for the score box, with a reverted value of Set_RepLenMax.
        If IsNumeric(TB_RepMaxLen.Text) = False OrElse Val(TB_RepMaxLen.Text) < 30 OrElse Val(TB_RepMaxLen.Text) > 200 Then
            MsgBox("Invalid Entry: Value must be numeric and between 30 and 200")
            TB_RepMaxLen.Text = Set_RepLenMax
            TB_RepMaxLen.Focus()
            TB_RepMaxLen.Select(0, TB_RepMaxLen.Text.Length)
        End If
    End Sub

    Private Sub CB_Reset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_Reset.Click
        ' Discards unsaved edits by reloading the values in use.
        LoadCurrent()
    End Sub

    Private Sub TB_ScoreMaxLen_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_ScoreMaxLen.TextChanged

    End Sub

    Private Sub RB_BatchAutomatic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_BatchAutomatic.CheckedChanged
        RBCheck()
    End Sub
End Class
