' Lets the user tune the statistical scorer's penalty weight and see hairpin reference scores
' rescaled live. On load, one StemLoop is built per hairpin and each hairpin's current RefScore is
' remembered. Each weight change released on the trackbar rescales the scores and refreshes the
' main form. Apply saves the scorer to settings, while Cancel puts back the old weight and the
' remembered scores.
Option Strict On
Imports VallaLor.RensaTraFile
Imports VallaLor.Mod_Publics
Imports VallaLor.RNAStructure

Public Class Form_Stringency

    Private _RensatraFile As RensaTraFile
    ''' <summary>
    ''' One StemLoop per hairpin, built once when the file is assigned, so a rescore only needs new
    ''' score factors.
    ''' </summary>
    Private _RensaTraFileStemLoops As Dictionary(Of RensaTraFile.Hairpin, RNAStructure.StemLoop) = New Dictionary(Of RensaTraFile.Hairpin, RNAStructure.StemLoop)
    ''' <summary>
    ''' RefScore of each hairpin at assignment time, which Cancel writes back.
    ''' </summary>
    Private _OrgScores As Dictionary(Of RensaTraFile.Hairpin, Double) = New Dictionary(Of RensaTraFile.Hairpin, Double)

    ''' <summary>
    ''' Weight in force when the form opened, restored on Cancel.
    ''' </summary>
    Private _OrgPenWeight As Double
    Private trbWeight_MouseDown_value As Integer
    ''' <summary>
    ''' True until Load finishes, and CalculatePenalties does nothing while it is set, so setting up
    ''' the controls cannot trigger a rescore.
    ''' </summary>
    Dim ini As Boolean = True
    Private Sub Form_StatStringency_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IsNothing(MainForm.RensaTraFile) Then
            Me.Close()
            Exit Sub
        End If
        _OrgPenWeight = StatScorer.PenaltyMasterWeight
        ' The trackbar works in hundredths, so a weight of 0.75 shows as 75.
        trbWeight.Value = CInt(StatScorer.PenaltyMasterWeight * 100)
        Me.RensaTraFile = MainForm.RensaTraFile
        ini = False
    End Sub

    Public Property PenaltyWeight() As Double
        Get
            Return StatScorer.PenaltyMasterWeight

        End Get
        Set(ByVal value As Double)
            ' Nothing is recomputed when the weight is unchanged.
            If value <> StatScorer.PenaltyMasterWeight Then
                StatScorer.PenaltyMasterWeight = value
                trbWeight.Value = CInt(value * 100)
                tbStringency.Text = CStr(value * 100)
                CalculatePenalties()

            End If
        End Set

    End Property

    Public Property RensaTraFile() As RensaTraFile
        Get
            Return _RensatraFile
        End Get
        Set(ByVal value As RensaTraFile)
            _RensatraFile = value
            Dim waitform As Form_Wait = New Form_Wait
            waitform.Label_Message.Text = "Evaluating Hairpins....Please Wait"
            waitform.Show()
            waitform.BringToFront()
            ' Lets the wait window paint before the loop below blocks the UI thread.
            Application.DoEvents()
            _RensaTraFileStemLoops.Clear()
            For Each hp As RensaTraFile.Hairpin In RensaTraFile.Hairpins
                ' Each hairpin's fold string becomes a StemLoop with the scorer's minimum loop
                ' size applied.
                Dim newstemloop As New StemLoop(hp.FoldString)
                newstemloop.SetMinLoopSize(StatScorer.MinLoopSize, True)
                _RensaTraFileStemLoops.Add(hp, newstemloop)
                _OrgScores.Add(hp, hp.RefScore)
            Next
            waitform.Close()
        End Set
    End Property

    ''' <summary>
    ''' Scales each hairpin from Org_RefScore rather than its current RefScore, so repeated changes
    ''' don't compound. For example, Org_RefScore 50 with factor 0.8 gives 40. The main form is then
    ''' refiltered, sorted and refreshed.
    ''' </summary>
    Public Sub CalculatePenalties()
        If ini = True Then Exit Sub

        Dim sfact As Dictionary(Of StemLoop, Double) = StatScorer.CalculateScoreFactors(_RensaTraFileStemLoops.Values)
        Dim sfactval As Double
        For Each hp As RensaTraFile.Hairpin In RensaTraFile.Hairpins
            sfactval = sfact(_RensaTraFileStemLoops(hp))
            hp.RefScore = CSng(hp.Org_RefScore * sfactval)
        Next
        RensaTraFile.FilterHairpins(True)
        MainForm.SortHairpins()
        MainForm.ApplyFilter()
        MainForm.SetControls()

    End Sub

    Private Sub trbWeight_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trbWeight.MouseDown
        ' Value at press time, compared on release so that only a real change triggers a rescore,
        ' not every drag step.
        trbWeight_MouseDown_value = trbWeight.Value
    End Sub

    Private Sub trbWeight_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trbWeight.MouseUp
        If trbWeight_MouseDown_value <> trbWeight.Value Then
            ' A slider value of 75 becomes a weight of 0.75.
            Me.PenaltyWeight = trbWeight.Value / 100
        End If
    End Sub

    Private Sub trbWeight_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trbWeight.Scroll
    End Sub

    Private Sub trbWeight_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles trbWeight.ValueChanged
        ' Shows the slider value as a percentage, not as the weight itself.
        tbStringency.Text = CStr(trbWeight.Value)
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Stores the scorer's string form so that its settings persist.
        My.Settings.StatisticsScorer = CStr(StatScorer)
        My.Settings.Save()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        StatScorer.PenaltyMasterWeight = _OrgPenWeight
        ' Puts back each hairpin's remembered score before the main form is refreshed.
        For Each hp2 As RensaTraFile.Hairpin In RensaTraFile.Hairpins
            hp2.RefScore = CSng(_OrgScores(hp2))

        Next

        RensaTraFile.FilterHairpins(True)
        MainForm.SortHairpins()
        MainForm.ApplyFilter()
        MainForm.SetControls()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
