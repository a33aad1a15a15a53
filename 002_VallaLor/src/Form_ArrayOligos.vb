''' <summary>
''' Dialog that collects probe and control settings for the filtered hairpins of a RensaTraFile, shows
''' the expected oligo count and writes the built probe sets to a text file.
''' </summary>
Public Class Form_ArrayOligos
    ''' <summary>
    ''' Stores the file whose filtered hairpins drive both the count shown in the dialog and the
    ''' probe build. No other setup happens here, so VMF may be Nothing if the caller passes
    ''' nothing.
    ''' </summary>
    Public Sub New(ByVal VMFile As RensaTraFile)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        VMF = VMFile

    End Sub

    ''' <summary>
    ''' Shared by CountOligos, which reads FiltHairpinCount, and by Button_Go_Click, which hands it
    ''' to the design class.
    ''' </summary>
    Public VMF As RensaTraFile
    ''' <summary>
    ''' Runs once the designer controls hold their initial values, so the label starts with a count
    ''' that matches the defaults.
    ''' </summary>
    Private Sub Form_ArrayOligos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        CountOligos()
    End Sub

    ''' <summary>
    ''' Recomputes the expected number of oligos from the current control values and writes it to
    ''' Label_OligoCount. With no file or zero filtered hairpins, the label is left as it was.
    ''' Example: with 10 hairpins and 2 probe replicates, there are 40 probes. Scrambled count 3 × 2
    ''' replicates gives 6, and mismatch replicates give 1, adding 10×2×7 = 140. Both flanks at
    ''' count 2 × 3 replicates give 12, adding 10×12 = 120. The total is 300.
    ''' </summary>
    Public Sub CountOligos()
        Dim HairpinCount As Integer
        Dim FlankingCount As Integer
        Dim ControlCount As Integer
        Dim MismatchCount As Integer
        If Not IsNothing(VMF) Then
            If VMF.FiltHairpinCount > 0 Then
                HairpinCount = VMF.FiltHairpinCount
                ' Each hairpin yields two probes per replicate.
                Dim miRNAProbes As Integer = HairpinCount * NumericUpDown_mirOligoRepCount.Value * 2
                If CheckBox_Scrambled.Checked Then
                    ControlCount = NumericUpDown_ScrambledCount.Value
                    ControlCount = ControlCount * NumericUpDown_ScrambledRepCount.Value
                End If
                If CheckBox_Mismatch.Checked Then
                    ' Mismatch controls add only their replicate count; the mismatch distance
                    ' value does not enter the count.
                    MismatchCount = NumericUpDown_MismatchRepCount.Value
                End If
                ' The flanking count is added once for each ticked side, so with both 5p and 3p
                ' ticked it is doubled before the replicates multiply it. If neither side is
                ' ticked, the result is 0.
                If CheckBox_Flanking.Checked Then
                    If CheckBox_Flanking5p.Checked Then
                        FlankingCount += NumericUpDown_FlankingCount.Value
                    End If
                    If CheckBox_Flanking3p.Checked Then
                        FlankingCount += NumericUpDown_FlankingCount.Value
                    End If
                    FlankingCount = FlankingCount * NumericUpDown_FlankingRepCount.Value
                End If

                ' Scrambled and mismatch controls scale with two per hairpin, like the probes,
                ' while flanking controls scale with one per hairpin. The number is converted to
                ' text implicitly.
                Label_OligoCount.Text = miRNAProbes + (HairpinCount * 2 * (ControlCount + MismatchCount)) + (HairpinCount * FlankingCount)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Every control that feeds the settings calls CountOligos when it changes, so the label stays
    ''' current as the user edits.
    ''' </summary>
    Private Sub NumericUpDown7_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_MismatchNucCount.ValueChanged
        CountOligos()
    End Sub

    Private Sub NumericUpDown_mirOligoRepCount_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_mirOligoRepCount.ValueChanged
        CountOligos()
    End Sub

    Private Sub CheckBox_Scrambled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Scrambled.CheckedChanged
        CountOligos()
    End Sub

    Private Sub NumericUpDown_ScrambledCount_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_ScrambledCount.ValueChanged
        CountOligos()
    End Sub

    Private Sub NumericUpDown_ScrambledRepCount_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_ScrambledRepCount.ValueChanged
        CountOligos()
    End Sub

    Private Sub CheckBox_Mismatch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Mismatch.CheckedChanged
        CountOligos()
    End Sub

    Private Sub NumericUpDown_MismatchRepCount_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_MismatchRepCount.ValueChanged
        CountOligos()
    End Sub


    Private Sub CheckBox_Flanking_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Flanking.CheckedChanged
        CountOligos()
    End Sub

    Private Sub NumericUpDown_FlankingCount_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_FlankingCount.ValueChanged
        CountOligos()
    End Sub

    Private Sub CheckBox_Flanking5p_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Flanking5p.CheckedChanged
        CountOligos()
    End Sub

    Private Sub CheckBox_Flanking3p_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Flanking3p.CheckedChanged
        CountOligos()
    End Sub

    Private Sub NumericUpDown_FlankingRepCount_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_FlankingRepCount.ValueChanged
        CountOligos()
    End Sub

    ''' <summary>
    ''' The target file is chosen first, so a cancelled save returns before anything is built and
    ''' leaves this dialog open.
    ''' </summary>
    Private Sub Button_Go_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Go.Click
        Dim ArrayAssign As HairpinArray_DesignClass


        Dim SaveBox As New SaveFileDialog
        SaveBox.Filter = ("Text Files (*.txt)|*.txt")
        If SaveBox.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        ' A fresh design object is created per click, so settings from an earlier click never
        ' carry over.
        ArrayAssign = New HairpinArray_DesignClass(VMF)

        ' FromLoop is true only when the terminal-loop option is selected. Any other choice in
        ' that group gives False.
        ArrayAssign.Settings.Probes.FromLoop = RadioButton_mirOligoFromTerminalLoop.Checked
        ArrayAssign.Settings.Probes.Size = NumericUpDown_mirOligoSize.Value
        ArrayAssign.Settings.Probes.Replicates = NumericUpDown_mirOligoRepCount.Value
        ArrayAssign.Settings.Probes.Offset5p = NumericUpDown_5pOffset.Value
        ArrayAssign.Settings.Probes.Offset3p = NumericUpDown_3pOffset.Value
        ArrayAssign.Settings.Controls.Scrambled.Use = CheckBox_Scrambled.Checked
        ArrayAssign.Settings.Controls.Scrambled.Count = NumericUpDown_ScrambledCount.Value
        ArrayAssign.Settings.Controls.Scrambled.Replicates = NumericUpDown_ScrambledRepCount.Value
        ArrayAssign.Settings.Controls.Mismatch.Use = CheckBox_Mismatch.Checked
        ArrayAssign.Settings.Controls.Mismatch.Distances = NumericUpDown_MismatchNucCount.Value
        ArrayAssign.Settings.Controls.Mismatch.Replicates = NumericUpDown_MismatchRepCount.Value
        ArrayAssign.Settings.Controls.Flanking.Use = CheckBox_Flanking.Checked
        ArrayAssign.Settings.Controls.Flanking.Use5p = CheckBox_Flanking5p.Checked
        ArrayAssign.Settings.Controls.Flanking.Use3p = CheckBox_Flanking3p.Checked
        ArrayAssign.Settings.Controls.Flanking.Distance = NumericUpDown_FlankingDistance.Value
        ArrayAssign.Settings.Controls.Flanking.FromHPBase = RadioButton_FlankingFromBase.Checked
        ArrayAssign.Settings.Controls.Flanking.Count = NumericUpDown_FlankingCount.Value
        ArrayAssign.Settings.Controls.Flanking.Replicates = NumericUpDown_FlankingRepCount.Value

        ' Linker text is copied even when its box is unticked; the Use flags carry whether each
        ' linker applies.
        ArrayAssign.Settings.Linkers.Lnk5 = TextBox_Linker5.Text
        ArrayAssign.Settings.Linkers.Lnk3 = TextBox_Linker3.Text
        ArrayAssign.Settings.Linkers.UseLnk5 = CheckBox_Linker5.Checked
        ArrayAssign.Settings.Linkers.UseLnk3 = CheckBox_Linker3.Checked
        ArrayAssign.Settings.Linkers.Lnk3 = TextBox_Linker3.Text

        ' The probe sets must be built from the settings above before SaveProbes writes them to
        ' the chosen path.
        ArrayAssign.BuildProbeSets()
        ArrayAssign.SaveProbes(SaveBox.FileName)

        ' Setting DialogResult closes the form when it is shown modally and reports success to the
        ' caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub

    ''' <summary>
    ''' Unticking disables the text box, so a linker can only be typed while its box is ticked.
    ''' </summary>
    Private Sub CheckBox_Linker5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Linker5.CheckedChanged
        TextBox_Linker5.Enabled = CheckBox_Linker5.Checked
    End Sub

    ''' <summary>
    ''' Any edit to the linker text ticks the matching box. That box's handler then keeps the text
    ''' box enabled, so the two stay in step.
    ''' </summary>
    Private Sub TextBox_Linker5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Linker5.TextChanged
        CheckBox_Linker5.Checked = True
    End Sub

    Private Sub CheckBox_Linker3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Linker3.CheckedChanged
        TextBox_Linker3.Enabled = CheckBox_Linker3.Checked
    End Sub

    Private Sub TextBox_Linker3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Linker3.TextChanged
        CheckBox_Linker3.Checked = True
    End Sub

End Class
