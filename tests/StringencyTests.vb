Imports VallaLor

''' <summary>Edit › Stringency with the shipped statistics scorer.</summary>
Public Class StringencyTests

    ''' <summary>Answers Form_Stringency: moves the weight as the slider does, then Apply or Cancel.</summary>
    Private Shared Function SetWeight(Weight As Double, Apply As Boolean) As Func(Of Form, DialogResult)
        ' AnswerDialogs calls the returned function once for each new modal window; any window
        ' that is not Form_Stringency, such as a message box, gets OK.
        Return Function(D)
                   Dim Frm = TryCast(D, Form_Stringency)
                   If Frm Is Nothing Then Return DialogResult.OK
                   Frm.PenaltyWeight = Weight
                   If Apply Then Frm.btnApply.PerformClick() Else Frm.btnCancel.PerformClick()
                   ' AnswerDialogs sets DialogResult only for answers other than None, so
                   ' returning None leaves the result to the Apply or Cancel click.
                   Return DialogResult.None
               End Function
    End Function

    <Fact>
    Public Sub TheSliderRescoresApplyKeepsAndCancelRestores()
        ' Both the saved setting and the shared StatScorer are emptied before start, so no scorer
        ' left by an earlier test carries over.
        VallaLor.My.Settings.StatisticsScorer = ""
        StatScorer = Nothing
        Using F = StartVallaLor()
            OpenMir(F)
            Dim HPs = F.RensaTraFile.Hairpins.Cast(Of VallaLor.RensaTraFile.Hairpin).ToList
            ' Scores are snapshotted in list order, so later lists can be compared with them index
            ' by index.
            Dim Org = HPs.Select(Function(H) H.RefScore).ToList

            AnswerDialogs(Sub() F.MenuItem1.PerformClick(), SetWeight(0.5, True))
            Dim Applied = HPs.Select(Function(H) H.RefScore).ToList
            ' At weight 0.5 at least one score must drop, and each must stay between half its old
            ' value and the old value, within 0.01; a score of 80 must land from 39.99 to 80.01.
            Assert.Contains(Enumerable.Range(0, Org.Count), Function(I) Applied(I) < Org(I))
            Assert.All(Enumerable.Range(0, Org.Count), Sub(I) Assert.InRange(Applied(I), Org(I) * 0.5 - 0.01, Org(I) + 0.01))
            Assert.Equal(F.RensaTraFile.FiltHairpins.Select(Function(H) H.RefScore).OrderByDescending(Function(S) S), F.RensaTraFile.FiltHairpins.Select(Function(H) H.RefScore))
            Assert.All(F.RensaTraChart.ChartHairpins, Sub(H) Assert.Contains(H, F.RensaTraFile.FiltHairpins))
            ' Apply stores the weight in the saved setting, which is read back here by converting
            ' it to a StatisticsScorer.
            Assert.Equal(0.5, CType(VallaLor.My.Settings.StatisticsScorer, StatisticsScorer).PenaltyMasterWeight)

            ' Cancel after moving to 1.0 must keep the applied scores and leave the shared scorer
            ' at 0.5.
            AnswerDialogs(Sub() F.MenuItem1.PerformClick(), SetWeight(1.0, False))
            Assert.Equal(Applied, HPs.Select(Function(H) H.RefScore).ToList)
            Assert.Equal(0.5, StatScorer.PenaltyMasterWeight)
        End Using
    End Sub

    <Fact>
    Public Sub TheShippedScorerPenalizesAFarHairpinOnlyWithAWeight()
        Dim Scorer = CType(File.ReadAllText(Path.Combine(ExeDir, "DefStatisticsScorer.txt")), StatisticsScorer)
        Assert.True(Scorer.ReferenceTable.StemLoopCount > 0)
        Assert.Contains(Scorer.PenaltyCategoryWeights.Values, Function(W) W.Use AndAlso W.Weight > 0)

        ' Both stem-loops have 16-pair stems; Near has a 10-base loop and Far a 60-base loop.
        Dim Near As New RNAStructure.StemLoop("((((((((((((((((..........))))))))))))))))")
        Dim Far As New RNAStructure.StemLoop("((((((((((((((((" & New String("."c, 60) & "))))))))))))))))")
        ' At master weight 0 every factor is exactly 1.0, so no penalty applies whatever the
        ' shape.
        Scorer.PenaltyMasterWeight = 0
        Assert.All(Scorer.CalculateScoreFactors({Near, Far}).Values, Sub(V) Assert.Equal(1.0, V))
        Scorer.PenaltyMasterWeight = 0.5
        Dim Factors = Scorer.CalculateScoreFactors({Near, Far})
        ' At 0.5 the long loop is penalised, falling below 1 and below the short loop's factor.
        Assert.True(Factors(Far) < 1.0)
        Assert.True(Factors(Far) < Factors(Near))
    End Sub

End Class
