' Dialog that edits run options for one or more Job objects at once. The caller must fill
' MyJoblist with at least one Job before showing it. Load fills the controls from the first job,
' and the box handlers check and tidy input while the user edits. Ok checks everything again, then
' ApplyCurrSet copies the same settings into every job and sets DialogResult. In the criteria
' boxes, 0 in a job and "Any" on screen mean the same thing. All three criteria boxes share the
' JobIni flag, so a change the checker makes to a box does not start another check.
Option Explicit On

Imports System.IO 'Path, GetFileName functions

Public Class Form_JopOptions

    ''' <summary>
    ''' Guard flag for CheckTextComboBox: set while it rewrites a box, so the events that rewrite
    ''' fires return at once instead of checking again.
    ''' </summary>
    Public JobIni As Boolean
    ''' <summary>
    ''' Items are read as Job; Load, the output button and CheckCBIndex all use Item(0), so the list
    ''' must not be empty.
    ''' </summary>
    Public MyJoblist As ArrayList 'List of jobs to edit options
    Private NewOutPath As String 'Output path chosen in the save dialog, applied on Ok

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Form_JopOptions2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Grab armload of variables and set controls 
        Dim j As Job
        ' myjoblist's elemental variable is j

        Dim tmp As String
        ' tmp starts as Nothing, which VB compares equal to "", so the first name gets no
        ' separator: jobs a.txt and b.txt give "a.txt; b.txt".
        For Each j In MyJoblist
            If tmp <> "" Then
                tmp &= "; "
            End If
            tmp &= Path.GetFileName(CStr(j.InpFilePath.Value))
        Next

        Label_InpFile.Text = tmp

        j = CType(MyJoblist.Item(0), Job)
        ' With several jobs only the first job's extension is shown, e.g. "*.csv". The output
        ' button is disabled, so NewOutPath can only be chosen for a single job.
        If MyJoblist.Count > 1 Then
            ' output as extension or file name?
            Label_OutpFile.Text = "*" & Path.GetExtension(CStr(j.OutFilePath.Value))
            Label_InpFile.Enabled = False
            Label_OutpFile.Enabled = False
            CB_OutpFile.Enabled = False
        Else
            Label_OutpFile.Text = Path.GetFileName(CStr(j.OutFilePath.Value))
        End If

        ' Every control starts from the first job's values, even when other jobs in the list
        ' differ.
        SetControls(CType(MyJoblist.Item(0), Job))

    End Sub

    Private Sub CB_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_Ok.Click
        ' sanity checks here
        If CheckAllTextComboBoxes() = False Then
            Exit Sub
        End If
        If CheckCBIndex() = False Then
            Exit Sub
        End If

        ApplyCurrSet()
        Me.DialogResult = DialogResult.OK
    End Sub


    Private Sub ApplyCurrSet()
        Dim j As Job
        ' Every job gets identical values. A job whose status was above 1 is shown as New, so
        ' pressing Ok without touching the status writes 0 into it.
        For Each j In MyJoblist
            ' above initialized as Job

            ' all settings are applied to all jobs
            ' combo boxes
            j.Status.Value = CBo_Status.SelectedIndex
            j.Config.Value = CBo_Conf.SelectedIndex
            j.Orient.Value = CBo_Orient.SelectedIndex

            ' text boxes
            j.WinSize.Value = Val(TB_WindSize.Text)
            j.StepSize.Value = Val(TB_StepSize.Text)

            ' Criteria box
            j.MinHPSize.Value = Val(ComboBox_SizeMin.Text)
            j.MaxHPSize.Value = Val(ComboBox_SizeMax.Text)
            j.MinRScore.Value = Val(ComboBox_RScore.Text)

        Next

        ' NewOutPath is set only through CB_OutpFile, which is enabled only for a single job, so
        ' writing it to item 0 covers the only job.
        If NewOutPath <> "" Then
            CType(MyJoblist.Item(0), Job).OutFilePath.Value = NewOutPath
        End If
    End Sub

    ''' <summary>
    ''' Fills all controls from one job. Passing SetStatus False leaves the status selection as it
    ''' is, which the Default button relies on.
    ''' </summary>
    Private Sub SetControls(ByVal j As Job, Optional ByVal SetStatus As Boolean = True)
        'Showing indeterminate state is very confusing
        Dim iStatus As Integer = CInt(j.Status.Value)
        If iStatus > 1 Then
            ' The status combo holds only New (0) and Done (1), so other states are shown as New.
            iStatus = 0
        End If

        ' set status to new or completed
        If SetStatus Then
            CBo_Status.SelectedIndex = iStatus
        End If

        CBo_Conf.SelectedIndex = CInt(j.Config.Value)
        CBo_Orient.SelectedIndex = CInt(j.Orient.Value)

        ' window size and step size
        TB_WindSize.Text = CStr(j.WinSize.Value)
        TB_StepSize.Text = CStr(j.StepSize.Value)

        ' criteria 
        If j.MinHPSize.Value <> 0 Then
            ComboBox_SizeMin.Text = CStr(j.MinHPSize.Value)
        Else : ComboBox_SizeMin.SelectedIndex = 0
        End If

        If j.MaxHPSize.Value <> 0 Then
            ComboBox_SizeMax.Text = CStr(j.MaxHPSize.Value)
        Else : ComboBox_SizeMax.SelectedIndex = 0
        End If

        If j.MinRScore.Value <> 0 Then
            ComboBox_RScore.Text = CStr(j.MinRScore.Value)
        Else : ComboBox_RScore.SelectedIndex = 0
        End If
        ' Typed text is checked when the box is left, so a value set here is checked at once.
        CheckAllTextComboBoxes()

    End Sub

    Private Sub CB_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_Cancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Late-bound check of any control with a Text property. An empty MinVal or MaxVal means no
    ''' bound on that side. When the check fails, the text is replaced by DefVal and the function
    ''' returns False. When it passes, DefVal is overwritten with the whole-number value of the text
    ''' through ByRef. Example: text "30" with MinVal "50" resets to DefVal and returns False.
    ''' </summary>
    Public Function CheckVal(ByRef CurrTB As Object, ByRef DefVal As Integer, _
                             Optional ByVal MinVal As String = Nothing, Optional ByVal MaxVal As String = Nothing) As Object
        CheckVal = True
        If IsNumeric(CurrTB.Text) = False Then
            Ini2 = True
            CurrTB.text = DefVal
            Ini2 = False
            CheckVal = False
        ElseIf MinVal <> "" AndAlso (Val(CurrTB.Text) < Val(MinVal)) Then
            Ini2 = True
            CurrTB.text = DefVal
            Ini2 = False
            CheckVal = False
        ElseIf MaxVal <> "" AndAlso (Val(CurrTB.Text) > Val(MaxVal)) Then
            Ini2 = True
            CurrTB.text = DefVal
            Ini2 = False
            CheckVal = False
        Else
            DefVal = CInt(Val(CurrTB.Text))
        End If
    End Function

    ''' <summary>
    ''' DefaultJob supplies the values. Status is left alone so that restoring defaults does not
    ''' mark a job New or Done.
    ''' </summary>
    Private Sub CB_Def_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_Def.Click
        ' load default values into form here
        SetControls(DefaultJob, False)
    End Sub

    Private Sub CB_OutpFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_OutpFile.Click
        Dim tmp As String
        Dim j As Job = CType(MyJoblist.Item(0), Job)
        tmp = CStr(j.OutFilePath.Value)
        ' The dialog opens on the first job's current output file. On Cancel, NewOutPath and the
        ' label keep their earlier values.
        SaveFileDialog1.InitialDirectory = Path.GetDirectoryName(tmp)
        SaveFileDialog1.FileName = Path.GetFileName(tmp)
        If SaveFileDialog1.ShowDialog = DialogResult.OK Then
            ' The new path is kept here and written to the first job only when Ok is pressed.
            NewOutPath = SaveFileDialog1.FileName
            Label_OutpFile.Text = NewOutPath
        End If
    End Sub

    ''' <summary>
    ''' All three boxes are checked without stopping early, so each one is tidied even when an
    ''' earlier one fails.
    ''' </summary>
    Private Function CheckAllTextComboBoxes() As Boolean
        Dim bRval As Boolean = True

        If CheckTextComboBox(ComboBox_SizeMin) = False Then
            bRval = False
        End If
        If CheckTextComboBox(ComboBox_SizeMax) = False Then
            bRval = False
        End If
        If CheckTextComboBox(ComboBox_RScore) = False Then
            bRval = False
        End If

        CheckAllTextComboBoxes = bRval
    End Function

    Private Function CheckTextComboBox(ByVal sender As Object) As Boolean
        'Check text combo box for valid input (numeric) and validate it

        ' Ctrl+Z protection and options form initialization
        If JobIni = True Then
            Exit Function
        End If

        ' here we initialize portion
        Dim bRval As Boolean = True
        Dim dVal As Double

        JobIni = True
        ' initialize
        Dim cb As ComboBox = CType(sender, ComboBox)
        ' Cases: "Any" is kept. "0" becomes "Any". Any text whose Val is 0 or less, such as "abc",
        ' "-3" or "0.0", becomes "Any", returns False and takes focus back. Any other text is
        ' reduced to its leading number, so "12abc" becomes "12", and is marked pink as a set
        ' limit.
        If cb.Text = "Any" Then
            ' All nothing changes here
        ElseIf (cb.Text = "0") Then
            cb.SelectedIndex = 0 'any
            cb.Text = "Any"
        Else
            Dim bIsNumeric As Boolean = IsNumeric(Val(cb.Text))
            dVal = Val(cb.Text)
            If Val(cb.Text) <= 0 Then
                'not a valid entry
                cb.SelectedIndex = 0 'any
                cb.Text = "Any"
                bRval = False
                sender.focus()
            Else
                'clean up the text value
                cb.Text = CStr(Val(cb.Text))
                cb.BackColor = Color.Pink
            End If
        End If

        ' Covers every path that ends on "Any", including the reset branch, so a box that was pink
        ' earlier goes back to white.
        If cb.Text = "Any" Then
            cb.BackColor = Color.White
        End If

        JobIni = False
        '<-----end of initialization portion

        CheckTextComboBox = bRval
    End Function

    ''' <summary>
    ''' Gives the first job. Methods that declare a local j use that local instead.
    ''' </summary>
    Private Function j() As Job
        ' catalog Job type to J
        j = CType(MyJoblist.Item(0), Job)
    End Function

    ''' <summary>
    ''' An index of -1 means the typed text matches no list entry; the box is restored from the
    ''' first job. That restore sets an index of 0 or more, so the events it raises find nothing
    ''' more to fix.
    ''' </summary>
    Public Function CheckCBIndex() As Boolean
        Dim bRval As Boolean = True
        If CBo_Orient.SelectedIndex < 0 Then
            CBo_Orient.SelectedIndex = CInt(j.Orient.Value)
            bRval = False
        End If
        If CBo_Status.SelectedIndex < 0 Then
            CBo_Status.SelectedIndex = CInt(j.Status.Value)
            bRval = False
        End If
        If CBo_Conf.SelectedIndex < 0 Then
            CBo_Conf.SelectedIndex = CInt(j.Config.Value)
            bRval = False
        End If
        CheckCBIndex = bRval
    End Function

    Private Sub ComboBox_SizeMin_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_SizeMin.SelectedIndexChanged
        CheckTextComboBox(sender)
    End Sub

    Private Sub ComboBox_SizeMin_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboBox_SizeMin.Validating
        CheckTextComboBox(sender)
    End Sub

    Private Sub ComboBox_RScore_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_RScore.SelectedIndexChanged
        CheckTextComboBox(sender)
    End Sub

    Private Sub ComboBox_RScore_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboBox_RScore.Validating
        CheckTextComboBox(sender)
    End Sub

    Private Sub ComboBox_SizeMax_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_SizeMax.SelectedIndexChanged
        CheckTextComboBox(sender)
    End Sub

    Private Sub ComboBox_SizeMax_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboBox_SizeMax.Validating
        CheckTextComboBox(sender)
    End Sub

    Private Sub CBo_Orient_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBo_Orient.SelectedIndexChanged
        CheckCBIndex()
    End Sub

    Private Sub CBo_Orient_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBo_Orient.TextChanged
        CheckCBIndex()
    End Sub

    Private Sub CBo_Status_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBo_Status.SelectedIndexChanged
        CheckCBIndex()
    End Sub

    Private Sub CBo_Status_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBo_Status.TextChanged
        CheckCBIndex()
    End Sub

    Private Sub CBo_Conf_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBo_Conf.SelectedIndexChanged
        CheckCBIndex()
    End Sub

    Private Sub CBo_Conf_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBo_Conf.TextChanged
        CheckCBIndex()
    End Sub
    Public Function Check_WinSize() As Boolean
        ' Accepts 50 to 2000, both ends included. On failure, the box shows the first job's window
        ' size again, takes focus and has its text selected for retyping.
        If Not IsNumeric(TB_WindSize.Text) OrElse Val(TB_WindSize.Text) < 50 OrElse Val(TB_WindSize.Text) > 2000 Then
            MsgBox("Invalid Entry: Window Size must be numeric and between 50 and 2000")
            TB_WindSize.Text = CStr(MyJoblist(0).WinSize.Value)
            TB_WindSize.Focus()
            TB_WindSize.Select(0, TB_WindSize.Text.Length)
            Return False
        End If
        Set_WindSize = CInt(Val(TB_WindSize.Text))
        Return True
    End Function
    Public Function Check_StepSize() As Boolean
        ' Fails when the text is not numeric or is below 1. For example, 0.5 fails and 3 passes.
        ' On failure the first job's step size is put back.
        If Not IsNumeric(TB_StepSize.Text) OrElse Val(TB_StepSize.Text) < 1 Then
            MsgBox("Invalid Entry: Step Size must be numeric and > 1")
            TB_StepSize.Text = CStr(MyJoblist(0).StepSize.Value)
            TB_StepSize.Focus()
            TB_StepSize.Select(0, TB_StepSize.Text.Length)
            Return False
        End If
        Set_StepSize = CInt(Val(TB_StepSize.Text))
        Return True
    End Function
    ''' <summary>
    ''' e.Cancel is never set. Check_WinSize refocuses the box itself when the entry fails.
    ''' </summary>
    Private Sub TB_WindSize_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TB_WindSize.Validating
        Check_WinSize()
    End Sub

    Private Sub TB_StepSize_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TB_StepSize.Validating
        Check_StepSize()
    End Sub
End Class
