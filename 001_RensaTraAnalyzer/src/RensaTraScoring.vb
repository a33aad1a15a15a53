''' <summary>
''' Scores a hairpin from its fold string, in which '(' and ')' mark paired positions and '.' marks
''' unpaired ones. CalcHPScores returns two numbers: a base score from CalcBaseScore, which is
''' points for paired positions minus costs for a large apex and for bulges, and a reference score
''' from CalcRefScore. The reference score multiplies factors from 0 to 1 for apex position, longest
''' helix, paired percentage and bulges near the apex. Most of these factors come from PenHP, which
''' measures a feature's distance from a preferred value. In mode 1, the Score_ functions return
''' {factor, reward, maximum reward} arrays, and a high product is boosted using RewHP rewards. The
''' Pen_ functions recompute the bare factors for mode 0 and CalcScorePenalties, and the module
''' keeps no state between calls.
''' </summary>
Module RensaTraScoring

    ''' <summary>
    ''' Returns a two-element Object array: element 0 is the base score and element 1 is the
    ''' reference score in its default mode 0, both computed from the same hairpin.
    ''' </summary>
    Function CalcHPScores(ByVal HP As RensaTraFile.Hairpin)

        CalcHPScores = New Object() {CalcBaseScore(HP), CalcRefScore(HP)}

    End Function

    ''' <summary>
    ''' Scores the structure in HP.Score_FoldStr by loading it into a temporary HairpinFile.Hairpin
    ''' and reading that object's PairedTotal, ApexSize and Bulges. Worked example: PairedTotal 40
    ''' gives 80, an apex of 20 costs 3, a symmetric bulge with SizeL 3 costs 6 and an asymmetric
    ''' bulge with sides 2 and 1 costs 6, so the result is 80 - 15 = 65.
    ''' </summary>
    Function CalcBaseScore(ByVal HP As RensaTraFile.Hairpin) As Double

        Dim TmpHairpin As New HairpinFile.Hairpin

        TmpHairpin.FoldString = HP.Score_FoldStr
        Dim PairedBaseMult, BulgeAsymMult, BulgeAsymMin, BulgeSymMult1, BulgeSymMult2, BulgeSymMin, BulgeSymMax, ApexMin, ApexMult As Double
        Dim MirStartTotal, MirEndTotal As Double

        ' Each paired position earns 2 points; everything after this only subtracts from that
        ' total.
        PairedBaseMult = 2
        BulgeSymMin = 0
        BulgeSymMax = 4
        BulgeSymMult1 = 1
        BulgeSymMult2 = 1.5
        BulgeAsymMin = 0
        BulgeAsymMult = 2
        ApexMin = 17
        ApexMult = 1

        MirStartTotal = TmpHairpin.PairedTotal * PairedBaseMult

        MirEndTotal = 0

        ' Only apex positions beyond 17 cost anything, one point each, so an apex of 17 or less is
        ' free.
        If TmpHairpin.ApexSize > ApexMin Then
            MirEndTotal += (TmpHairpin.ApexSize - ApexMin) * ApexMult
        End If

        ' A hairpin without bulges skips the loop and is charged for its apex alone.
        If Not IsNothing(TmpHairpin.Bulges) Then
            For Each MirBulge As HairpinFile.Hairpin.Bulge In TmpHairpin.Bulges

                ' Bulge types are compared as these exact strings; any other type value adds no
                ' cost.
                If MirBulge.BulgeType = "Symetric" Then
                    ' A symmetric bulge is charged for both sides as 2 * SizeL, at 1 point per
                    ' position up to size 4 and 1.5 beyond it: size 4 costs 8, size 5 costs 15.
                    If MirBulge.SizeL > BulgeSymMin Then
                        If MirBulge.SizeL <= BulgeSymMax Then
                            MirEndTotal += (2 * MirBulge.SizeL) * BulgeSymMult1
                        Else
                            MirEndTotal += (2 * MirBulge.SizeL) * BulgeSymMult2
                        End If
                    End If
                ElseIf MirBulge.BulgeType = "Asymetric" Then
                    ' Asymmetric bulges charge each side separately at 2 points per unpaired
                    ' position, so sides 3 and 1 cost 8.
                    If MirBulge.SizeL > BulgeAsymMin Then
                        MirEndTotal += MirBulge.SizeL * BulgeAsymMult
                    End If
                    If MirBulge.SizeR > BulgeAsymMin Then
                        MirEndTotal += MirBulge.SizeR * BulgeAsymMult
                    End If
                End If

            Next
        End If

        ' Can be negative when bulge and apex costs exceed the paired points.
        CalcBaseScore = MirStartTotal - MirEndTotal

    End Function

    ''' <summary>
    ''' Product of the same four factors as CalcRefScore mode 0; each lies between 0 and 1, so one
    ''' poor feature pulls the whole value toward 0.
    ''' </summary>
    Function CalcScorePenalties(ByVal ScoreHP As HairpinFile.Hairpin) As Double

        CalcScorePenalties = Pen_ApexPos(ScoreHP) * Pen_MaxHelixSize(ScoreHP) * Pen_MirProbInd(ScoreHP) * Pen_PercPaired(ScoreHP)

    End Function

    ''' <summary>
    ''' Mode 0 returns the plain product of the four penalty factors. Mode 1 multiplies the factors
    ''' from the four Score_ functions and the bulge factor, and raises the product only when it
    ''' reaches 0.8, by 1 plus the ratio of collected rewards to collected maxima. Any other
    ''' ScoreMode assigns nothing, so the Object result is Nothing.
    ''' </summary>
    Function CalcRefScore(ByVal ScoreHP As HairpinFile.Hairpin, Optional ByVal ScoreMode As Byte = 0)

        Dim TmpScore, TmpMult, TmpWeight As Double

        If ScoreMode = 0 Then
            CalcRefScore = Pen_ApexPos(ScoreHP) * Pen_MaxHelixSize(ScoreHP) * Pen_MirProbInd(ScoreHP) * Pen_PercPaired(ScoreHP)
        ElseIf ScoreMode = 1 Then
            Dim TmpParamAry As Object

            ' Starts at 1, the neutral value for the running product.
            TmpScore = 1
            TmpParamAry = Score_ApexPos(ScoreHP)
            TmpScore *= TmpParamAry(0)
            ' A feature contributes its reward (element 1) and its maximum reward (element 2) only
            ' when its own factor is at least 0.8.
            If TmpParamAry(0) >= 0.8 Then
                TmpMult += TmpParamAry(1)
                TmpWeight += TmpParamAry(2)
            End If

            TmpParamAry = Score_MaxHelixSize(ScoreHP)
            TmpScore *= TmpParamAry(0)
            If TmpParamAry(0) >= 0.8 Then
                TmpMult += TmpParamAry(1)
                TmpWeight += TmpParamAry(2)
            End If

            TmpParamAry = Score_PercPaired(ScoreHP)
            TmpScore *= TmpParamAry(0)
            If TmpParamAry(0) >= 0.8 Then
                TmpMult += TmpParamAry(1)
                TmpWeight += TmpParamAry(2)
            End If

            ' Score_ApexSize's factor is always 1, so its reward of 1 to 1.4 and its maximum of
            ' 1.4 are always collected.
            TmpParamAry = Score_ApexSize(ScoreHP)
            TmpScore *= TmpParamAry(0)
            If TmpParamAry(0) >= 0.8 Then
                TmpMult += TmpParamAry(1)
                TmpWeight += TmpParamAry(2)
            End If

            ' The bulge factor only enters the product; it has no reward pair.
            TmpScore *= Score_MirProbInd(ScoreHP)
            ' Every factor lies between 0 and 1, so a product of 0.8 or more means each of the
            ' four features passed its own 0.8 test; TmpWeight is then 2 + 2 + 2 + 1.4 = 7.4 and
            ' the division cannot be by zero.
            If TmpScore >= 0.8 Then
                ' With every reward at its maximum the multiplier is 2; for example, a product of
                ' 0.9 with rewards summing to 5.55 gives 1 + 0.75 = 1.75 and a score of 1.575.
                TmpMult = 1 + (TmpMult / TmpWeight)
                CalcRefScore = TmpScore * TmpMult
            Else
                CalcRefScore = TmpScore
            End If

        End If

    End Function

    ''' <summary>
    ''' Turns the distance of CV from the preferred value MV into a factor: 1 at MV, otherwise 1 -
    ''' (distance / Vr) ^ Ex clamped at 0, then lifted to (p + Av) / (1 + Av). The R triple, listed
    ''' first, applies above MV and the L triple below it. With Av 0.1 the floor is 0.1 / 1.1, about
    ''' 0.091, reached once the distance equals Vr. With Ex 20 and Vr 9, a distance of 8 gives
    ''' (8/9)^20 ≈ 0.095 and a factor of about 0.914.
    ''' </summary>
    Function PenHP(ByVal CV, ByVal MV, ByVal ExR, ByVal VrR, ByVal AvR, ByVal ExL, ByVal VrL, ByVal AvL)

        If CV < MV Then
            PenHP = (MV - CV)
            PenHP = PenHP ^ ExL
            ' Equals 1 - (distance / VrL) ^ ExL; a negative value means the distance exceeded VrL.
            PenHP = ((VrL ^ ExL) - PenHP) / (VrL ^ ExL)
            If PenHP < 0 Then PenHP = 0
            PenHP = PenHP + AvL
            PenHP = PenHP / (1 + AvL)
        ElseIf CV > MV Then
            PenHP = (CV - MV)
            PenHP = PenHP ^ ExR
            PenHP = ((VrR ^ ExR) - PenHP) / (VrR ^ ExR)
            If PenHP < 0 Then PenHP = 0
            PenHP = PenHP + AvR
            PenHP = PenHP / (1 + AvR)
        Else
            PenHP = 1
        End If

    End Function

    ''' <summary>
    ''' Reward peaks at R_MaxVal when CurrHPVal equals R_MedVal and falls by (distance / R_DistVal)
    ''' ^ R_Ex, floored at R_Min. The _L set applies at or below the median and the _R set above it.
    ''' Example with median 51, max 2, distance 2, exponent 6 and floor 1: 51 gives 2, 49 gives 1,
    ''' and 48 gives 2 - 11.4, which is floored to 1.
    ''' </summary>
    Function RewHP(ByVal CurrHPVal, ByVal R_MedVal, ByVal R_MaxVal, _
                ByVal R_Ex_L, ByVal R_DistVal_L, ByVal R_Min_L, _
                ByVal R_Ex_R, ByVal R_DistVal_R, ByVal R_Min_R)

        Dim ValDiff, ExVal, RewVal, RewMinVal As Double

        If CurrHPVal <= R_MedVal Then
            ExVal = R_Ex_L : RewVal = R_DistVal_L : RewMinVal = R_Min_L
        Else
            ExVal = R_Ex_R : RewVal = R_DistVal_R : RewMinVal = R_Min_R
        End If

        ValDiff = Math.Abs(CurrHPVal - R_MedVal)
        ValDiff /= RewVal
        RewHP = R_MaxVal - (ValDiff ^ ExVal)
        If RewHP < RewMinVal Then RewHP = RewMinVal

    End Function

    ''' <summary>
    ''' Factor and reward for where the apex midpoint sits as a percentage of the fold length.
    ''' Returns {factor, reward, 2}, where 2 is the reward maximum that CalcRefScore collects as
    ''' weight.
    ''' </summary>
    Function Score_ApexPos(ByVal ScoreHP As HairpinFile.Hairpin)

        Dim ApexPos, ApexPosPerc, ApexOpenPos, ApexClosePos, ApexSize, ApexPosPointF, ApexPosPointV As Double

        ApexOpenPos = ScoreHP.ApexOpenPos
        ApexClosePos = ScoreHP.ApexClosePos
        ApexSize = ScoreHP.ApexSize

        ApexPosPerc = Math.Round(((100 * ApexSize) / Len(ScoreHP.FoldString)), 1)
        ' Midpoint of the apex opening and closing positions; for example, 40 and 50 in a fold of
        ' length 90 give 45, which is 50.0 percent.
        ApexPos = ApexOpenPos + ((ApexClosePos - ApexOpenPos) / 2)
        ApexPosPerc = Math.Round(((100 * ApexPos) / Len(ScoreHP.FoldString)), 1)

        ' Both sides use exponent 20 and range 9, so the factor stays near 1 within a few percent
        ' of 50.7 and hits its floor of about 0.091 at 41.7 or 59.7 percent.
        ApexPosPointF = PenHP(ApexPosPerc, 50.7, 20, 9, 0.1, 20, 9, 0.1)

        ApexPosPointV = RewHP(ApexPosPerc, 51, 2, 6, 2, 1, 6, 2, 1)

        Return New Object() {ApexPosPointF, ApexPosPointV, 2}

    End Function

    ''' <summary>
    ''' Finds the longest run of stacked pairs and returns {factor, reward, 2}.
    ''' </summary>
    Function Score_MaxHelixSize(ByVal ScoreHP As HairpinFile.Hairpin)

        Dim MaxHelixSize, MaxHelixMin, MaxHelixMax, MaxHelixSizePen, MaxHelixPointF As Double
        Dim Pos0, PairTotal, ParaPos As Integer

        ' Pairs the k-th '(' from the left with the k-th ')' from the right, which treats the fold
        ' as one unbranched stem. Each pass starts at the next '(' and at the nearest ')' at or
        ' left of ParaPos. It then extends while both inward neighbours are still brackets, so a
        ' bulge or loop on either side ends the run. Example: '(((.((....)))))' gives runs of 3
        ' and then 2, so the maximum is 3.
        Pos0 = 1
        PairTotal = 0
        ParaPos = Len(ScoreHP.FoldString)
        Do
            Pos0 = InStr(Pos0, ScoreHP.FoldString, "(")
            If Pos0 = 0 Then Exit Do
            ParaPos = InStrRev(ScoreHP.FoldString, ")", ParaPos)
            PairTotal = 1
            Do While ((Mid(ScoreHP.FoldString, (Pos0 + PairTotal), 1) = "(") And (Mid(ScoreHP.FoldString, (ParaPos - PairTotal), 1) = ")"))
                PairTotal += 1
            Loop
            If PairTotal > MaxHelixSize Then MaxHelixSize = PairTotal
            ' Moves both ends past the run so the next search starts beyond it.
            Pos0 += PairTotal : ParaPos -= PairTotal
        Loop

        MaxHelixMax = 10.8
        MaxHelixMin = 30

        ' Only helices shorter than 10.8 are penalised, using the left-side exponent 30 and range
        ' 7: 5 gives about 0.997, 4 about 0.62, and 3 or fewer the floor of about 0.091.
        If MaxHelixSize < 10.8 Then
            MaxHelixSizePen = PenHP(MaxHelixSize, 10.8, 13, 18, 0.1, 30, 7, 0.1)
        Else
            MaxHelixSizePen = 1
        End If

        Dim RewMedVal, RewMaxVal, RewDistVal As Object

        RewMedVal = 9
        RewMaxVal = 2
        RewDistVal = 2

        ' The reward is 1 below 7 and 2 from 9 up. Between them it follows RewHP with exponent 5
        ' over distance 2, so 7 gives 1 and 8 gives 2 - 0.5^5, about 1.97.
        If MaxHelixSize < (RewMedVal - RewDistVal) Then
            MaxHelixPointF = 1
        ElseIf (MaxHelixSize >= (RewMedVal - RewDistVal)) And (MaxHelixSize < RewMedVal) Then
            MaxHelixPointF = RewHP(MaxHelixSize, RewMedVal, RewMaxVal, 5, RewDistVal, 1, 4, 10, 1)
        ElseIf MaxHelixSize >= RewMedVal Then
            MaxHelixPointF = RewMaxVal
        Else
            MaxHelixPointF = 1
        End If

        Return New Object() {MaxHelixSizePen, MaxHelixPointF, RewMaxVal}

    End Function

    ''' <summary>
    ''' Never penalises, since the factor is always 1. Rewards an apex from 10 through 25 with 1.4,
    ''' above 25 and below 35 with 1.2 (halfway between 1 and 1.4), and any other size with 1;
    ''' returns 1.4 as the maximum.
    ''' </summary>
    Function Score_ApexSize(ByVal ScoreHP As HairpinFile.Hairpin)

        Dim ApexSize, ApexSizePen, ApexSizePoint, ApexMin As Double

        ApexSize = ScoreHP.ApexSize

        ApexMin = 1.4

        ApexSizePen = 1
        ApexSizePoint = 1

        If (ApexSize >= 10) AndAlso (ApexSize <= 25) Then
            ApexSizePoint = ApexMin
        ElseIf (ApexSize > 25) AndAlso (ApexSize < 35) Then
            ApexSizePoint = ((ApexMin - 1) / 2) + 1
        End If

        Return New Object() {ApexSizePen, ApexSizePoint, ApexMin}

    End Function

    ''' <summary>
    ''' Scores the share of non-dot characters in the fold, as a percentage rounded to one decimal,
    ''' around a preference of 74; returns {factor, reward, 2}.
    ''' </summary>
    Function Score_PercPaired(ByVal ScoreHP As HairpinFile.Hairpin)

        Dim PairedPerc, PercPairedPen As Double

        Dim ApexDotTotalP, ApexPairTotalP, ApexDotPercP, ApexPairPercP As Object

        ' Every character other than '.' counts toward the paired total.
        ApexPairTotalP = Len(Replace(ScoreHP.FoldString, ".", ""))
        ApexDotTotalP = Len(Replace(Replace(ScoreHP.FoldString, ")", ""), "(", ""))

        ApexPairPercP = Math.Round((100 * ApexPairTotalP / Len(ScoreHP.FoldString)), 1)
        ApexDotPercP = Math.Round((100 * ApexDotTotalP / Len(ScoreHP.FoldString)), 1)

        PairedPerc = ApexPairPercP

        ' Below 74 the range is 20 with exponent 15, and above it the range is 16 with exponent 7.
        ' The factor therefore bottoms out at 54 or 90 percent, and 84 percent gives about 0.966.
        PercPairedPen = PenHP(PairedPerc, 74, 7, 16, 0.1, 15, 20, 0.1)

        Dim ApexPosRewPointVal As Double

        ' The reward falls from 2 at 74 percent to its floor of 1 at 68 (exponent 4, distance 6)
        ' or at 87 (exponent 8, distance 13); 71 gives 1.9375.
        ApexPosRewPointVal = RewHP(PairedPerc, 74, 2, 4, 6, 1, 8, 13, 1)

        Return New Object() {PercPairedPen, ApexPosRewPointVal, 2}

    End Function

    ''' <summary>
    ''' Returns a single value from 0 to 1, not an array: the best score over 20-position windows on
    ''' each side of the apex. For each offset Cyc the left window ends Cyc positions before the
    ''' rounded apex and the right window starts Cyc after it. For example, apex 50 with Cyc 2 gives
    ''' windows 29 to 48 and 52 to 71. A window scores its pairing level times the worst bulge lying
    ''' wholly inside it, and the result is 0 when no window fits in the fold string.
    ''' </summary>
    Function Score_MirProbInd(ByVal ScoreHP As HairpinFile.Hairpin)

        Dim St As Integer
        Dim AXScore As Object

        St = Len(ScoreHP.FoldString)

        Dim LOpen, LClose, LSize, ROpen, RClose, RSize, LPairedSum, LMirPoint, RMirPoint As Object
        Dim ApexRange As Object

        ApexRange = 42

        Dim LPairPerc, LDotPerc, LParam, RPairPerc, RDotPerc, RParam As Object

        Dim Cyc, LCoreStartPos, LCoreEndPos, RCoreStartPos, RCoreEndPos, Inc As Object

        Dim LMirPointTotal, RMirPointTotal As Object
        Dim LMaxMir, RMaxMir As Object

        AXScore = 0

        Dim CoreSeqLen As Object

        CoreSeqLen = 20

        ' Offsets run from 2 to 22, so the windows slide outward until they reach 41 positions
        ' from the apex.
        For Cyc = 2 To ApexRange - CoreSeqLen

            Inc = 0

            ' Math.Round without a mode rounds halves to even, so an apex at 50.5 is taken as 50
            ' and one at 51.5 as 52.
            LCoreStartPos = Math.Round(ScoreHP.ApexPos, 0) - CoreSeqLen - Cyc + 1
            LCoreEndPos = LCoreStartPos + CoreSeqLen - 1
            RCoreStartPos = Math.Round(ScoreHP.ApexPos, 0) + Cyc
            RCoreEndPos = RCoreStartPos + CoreSeqLen - 1

            ' A window that would start before position 1 gets 0 for its side instead of being
            ' clipped; the right side below does the same past the end.
            If LCoreStartPos > 0 Then
                LOpen = Mid(ScoreHP.FoldString, LCoreStartPos, CoreSeqLen)
                ' LDotPerc holds the count of non-dot characters. Over 63 percent paired earns 1,
                ' over 50 earns 0.5, and anything else earns 0.2.
                LDotPerc = Len(Replace(LOpen, ".", ""))
                LPairPerc = Math.Round(100 * (LDotPerc / CoreSeqLen), 0)
                If LPairPerc > 63 Then
                    LParam = 1
                ElseIf LPairPerc > 50 Then
                    LParam = 0.5
                Else
                    LParam = 0.2
                End If
            Else
                LParam = 0
            End If

            If RCoreEndPos <= Len(ScoreHP.FoldString) Then
                ROpen = Mid(ScoreHP.FoldString, RCoreStartPos, CoreSeqLen)
                RDotPerc = Len(Replace(ROpen, ".", ""))
                RPairPerc = Math.Round(100 * (RDotPerc / CoreSeqLen), 0)
                If RPairPerc > 63 Then
                    RParam = 1
                ElseIf RPairPerc > 50 Then
                    RParam = 0.5
                Else
                    RParam = 0.2
                End If
            Else
                RParam = 0
            End If

            ' Both sides start at 1 and only go down, keeping the lowest bulge point found in this
            ' window, so one wide bulge outweighs several small ones.
            LMaxMir = 1 : RMaxMir = 1

            If Not IsNothing(ScoreHP.Bulges) Then
                For Each MirBulge As HairpinFile.Hairpin.Bulge In ScoreHP.Bulges

                    LOpen = MirBulge.LOpen
                    LClose = MirBulge.LClose
                    ' Sizes count the positions strictly between open and close; for example,
                    ' LOpen 10 and LClose 14 give 3.
                    LSize = LClose - LOpen - 1
                    ROpen = MirBulge.ROpen
                    RClose = MirBulge.RClose
                    RSize = RClose - ROpen - 1

                    LPairedSum = LSize + RSize

                    LMirPoint = Nothing
                    RMirPoint = Nothing

                    ' Equal-sided bulges tolerate one more position per grade than unequal ones:
                    ' size 4 scores 1 when both sides match but 0.75 otherwise.
                    If LSize = RSize Then
                        ' A bulge side counts only if it lies wholly inside the current window, so
                        ' one bulge can affect the left window, the right one, both or neither.
                        If (LOpen >= LCoreStartPos) And (LClose <= LCoreEndPos) Then
                            If LSize <= 4 Then
                                LMirPoint = 1
                            ElseIf LSize = 5 Then
                                LMirPoint = 0.75
                            ElseIf LSize = 6 Then
                                LMirPoint = 0.5
                            Else
                                LMirPoint = 0.1
                            End If
                        End If
                        If (ROpen >= RCoreStartPos) And (RClose <= RCoreEndPos) Then
                            If RSize <= 4 Then
                                RMirPoint = 1
                            ElseIf RSize = 5 Then
                                RMirPoint = 0.75
                            ElseIf RSize = 6 Then
                                RMirPoint = 0.5
                            Else
                                RMirPoint = 0.1
                            End If
                        End If
                    Else
                        If (LOpen >= LCoreStartPos) And (LClose <= LCoreEndPos) Then
                            If LSize <= 3 Then
                                LMirPoint = 1
                            ElseIf LSize = 4 Then
                                LMirPoint = 0.75
                            ElseIf LSize = 5 Then
                                LMirPoint = 0.5
                            Else
                                LMirPoint = 0.1
                            End If
                        End If
                        If (ROpen >= RCoreStartPos) And (RClose <= RCoreEndPos) Then
                            If RSize <= 3 Then
                                RMirPoint = 1
                            ElseIf RSize = 4 Then
                                RMirPoint = 0.75
                            ElseIf RSize = 5 Then
                                RMirPoint = 0.5
                            Else
                                RMirPoint = 0.1
                            End If
                        End If
                    End If

                    ' Nothing means this side of the bulge fell outside the window and leaves the
                    ' running minimum unchanged.
                    If Not IsNothing(LMirPoint) Then
                        If LMirPoint < LMaxMir Then LMaxMir = LMirPoint
                    End If

                    If Not IsNothing(RMirPoint) Then
                        If RMirPoint < RMaxMir Then RMaxMir = RMirPoint
                    End If

                Next
            End If

            ' Example: a window that is 75 percent paired (1) and holds a symmetric bulge of size
            ' 5 (0.75) scores 0.75.
            LMirPointTotal = LParam * LMaxMir
            RMirPointTotal = RParam * RMaxMir

            ' Keeps the best side and offset seen so far, starting from 0.
            If LMirPointTotal > AXScore Then AXScore = LMirPointTotal
            If RMirPointTotal > AXScore Then AXScore = RMirPointTotal

        Next

        Return AXScore

    End Function

    '----------------------------------------------

    Function Pen_ApexPos(ByVal ScoreHP As HairpinFile.Hairpin)

        ' Computes the same value as element 0 of Score_ApexPos, but as a separate copy, so a
        ' change to one does not reach the other; CalcRefScore mode 0 and CalcScorePenalties use
        ' this one.
        Dim ApexPos, ApexPosPerc, ApexOpenPos, ApexClosePos, ApexSize, ApexPosPenF As Double

        ApexOpenPos = ScoreHP.ApexOpenPos
        ApexClosePos = ScoreHP.ApexClosePos
        ApexSize = ScoreHP.ApexSize

        ApexPosPerc = Math.Round(((100 * ApexSize) / Len(ScoreHP.FoldString)), 1)
        ' The penalty sees only the apex midpoint as a percentage of fold length, rounded to one
        ' decimal.
        ApexPos = ApexOpenPos + ((ApexClosePos - ApexOpenPos) / 2)
        ApexPosPerc = Math.Round(((100 * ApexPos) / Len(ScoreHP.FoldString)), 1)

        ApexPosPenF = PenHP(ApexPosPerc, 50.7, 20, 9, 0.1, 20, 9, 0.1)

        Return ApexPosPenF

    End Function

    Function Pen_MaxHelixSize(ByVal ScoreHP As HairpinFile.Hairpin)

        ' Repeats the helix scan and penalty of Score_MaxHelixSize without the reward; mode 0
        ' relies on this copy alone.
        Dim MaxHelixSize, MaxHelixMin, MaxHelixMax, MaxHelixSizePen As Double
        Dim Pos0, PairTotal, ParaPos As Integer

        Pos0 = 1
        PairTotal = 0
        ParaPos = Len(ScoreHP.FoldString)
        ' Uses the same outside-in bracket pairing as Score_MaxHelixSize, so both copies assume
        ' one unbranched stem.
        Do
            Pos0 = InStr(Pos0, ScoreHP.FoldString, "(")
            If Pos0 = 0 Then Exit Do
            ParaPos = InStrRev(ScoreHP.FoldString, ")", ParaPos)
            PairTotal = 1
            Do While ((Mid(ScoreHP.FoldString, (Pos0 + PairTotal), 1) = "(") And (Mid(ScoreHP.FoldString, (ParaPos - PairTotal), 1) = ")"))
                PairTotal += 1
            Loop
            If PairTotal > MaxHelixSize Then MaxHelixSize = PairTotal
            Pos0 += PairTotal : ParaPos -= PairTotal
        Loop

        MaxHelixMax = 10.8
        MaxHelixMin = 30

        If MaxHelixSize < 10.8 Then
            MaxHelixSizePen = PenHP(MaxHelixSize, 10.8, 13, 18, 0.1, 30, 7, 0.1)
        Else
            MaxHelixSizePen = 1
        End If

        Return MaxHelixSizePen

    End Function

    Function Pen_PercPaired(ByVal ScoreHP As HairpinFile.Hairpin)

        ' Computes the same factor as element 0 of Score_PercPaired, independently of it.
        Dim PairedPerc, PercPairedPen As Double

        Dim ApexDotTotalP, ApexPairTotalP, ApexDotPercP, ApexPairPercP As Object

        ApexPairTotalP = Len(Replace(ScoreHP.FoldString, ".", ""))
        ApexDotTotalP = Len(Replace(Replace(ScoreHP.FoldString, ")", ""), "(", ""))

        ApexPairPercP = Math.Round((100 * ApexPairTotalP / Len(ScoreHP.FoldString)), 1)
        ApexDotPercP = Math.Round((100 * ApexDotTotalP / Len(ScoreHP.FoldString)), 1)

        PairedPerc = ApexPairPercP

        PercPairedPen = PenHP(PairedPerc, 74, 7, 16, 0.1, 15, 20, 0.1)

        Return PercPairedPen

    End Function

    Function Pen_MirProbInd(ByVal ScoreHP As HairpinFile.Hairpin)

        ' Performs line for line the same window and bulge scan as Score_MirProbInd and gives the
        ' same value. Mode 0 uses this copy and mode 1 the other, so editing one alone makes the
        ' two modes score bulges differently.
        Dim St As Integer
        Dim AXScore As Object

        St = Len(ScoreHP.FoldString)

        Dim LOpen, LClose, LSize, ROpen, RClose, RSize, LPairedSum, LMirPoint, RMirPoint As Object
        Dim ApexRange As Object

        ApexRange = 42

        Dim LPairPerc, LDotPerc, LParam, RPairPerc, RDotPerc, RParam As Object

        Dim Cyc, LCoreStartPos, LCoreEndPos, RCoreStartPos, RCoreEndPos, Inc As Object

        Dim LMirPointTotal, RMirPointTotal As Object
        Dim LMaxMir, RMaxMir As Object

        AXScore = 0

        Dim CoreSeqLen As Object

        CoreSeqLen = 20

        For Cyc = 2 To ApexRange - CoreSeqLen

            Inc = 0

            LCoreStartPos = Math.Round(ScoreHP.ApexPos, 0) - CoreSeqLen - Cyc + 1
            LCoreEndPos = LCoreStartPos + CoreSeqLen - 1
            RCoreStartPos = Math.Round(ScoreHP.ApexPos, 0) + Cyc
            RCoreEndPos = RCoreStartPos + CoreSeqLen - 1

            ' As in Score_MirProbInd, a window that does not fit inside the fold string
            ' contributes 0 for its side.
            If LCoreStartPos > 0 Then
                LOpen = Mid(ScoreHP.FoldString, LCoreStartPos, CoreSeqLen)
                LDotPerc = Len(Replace(LOpen, ".", ""))
                LPairPerc = Math.Round(100 * (LDotPerc / CoreSeqLen), 0)
                If LPairPerc > 63 Then
                    LParam = 1
                ElseIf LPairPerc > 50 Then
                    LParam = 0.5
                Else
                    LParam = 0.2
                End If
            Else
                LParam = 0
            End If

            If RCoreEndPos <= Len(ScoreHP.FoldString) Then
                ROpen = Mid(ScoreHP.FoldString, RCoreStartPos, CoreSeqLen)
                RDotPerc = Len(Replace(ROpen, ".", ""))
                RPairPerc = Math.Round(100 * (RDotPerc / CoreSeqLen), 0)
                If RPairPerc > 63 Then
                    RParam = 1
                ElseIf RPairPerc > 50 Then
                    RParam = 0.5
                Else
                    RParam = 0.2
                End If
            Else
                RParam = 0
            End If

            ' The running minimum restarts at 1 for every offset, so a bulge affects only the
            ' windows that contain it.
            LMaxMir = 1 : RMaxMir = 1

            If Not IsNothing(ScoreHP.Bulges) Then
                For Each MirBulge As HairpinFile.Hairpin.Bulge In ScoreHP.Bulges

                    LOpen = MirBulge.LOpen
                    LClose = MirBulge.LClose
                    LSize = LClose - LOpen - 1
                    ROpen = MirBulge.ROpen
                    RClose = MirBulge.RClose
                    RSize = RClose - ROpen - 1

                    LPairedSum = LSize + RSize

                    LMirPoint = Nothing
                    RMirPoint = Nothing

                    If LSize = RSize Then
                        If (LOpen >= LCoreStartPos) And (LClose <= LCoreEndPos) Then
                            If LSize <= 4 Then
                                LMirPoint = 1
                            ElseIf LSize = 5 Then
                                LMirPoint = 0.75
                            ElseIf LSize = 6 Then
                                LMirPoint = 0.5
                            Else
                                LMirPoint = 0.1
                            End If
                        End If
                        If (ROpen >= RCoreStartPos) And (RClose <= RCoreEndPos) Then
                            If RSize <= 4 Then
                                RMirPoint = 1
                            ElseIf RSize = 5 Then
                                RMirPoint = 0.75
                            ElseIf RSize = 6 Then
                                RMirPoint = 0.5
                            Else
                                RMirPoint = 0.1
                            End If
                        End If
                    Else
                        If (LOpen >= LCoreStartPos) And (LClose <= LCoreEndPos) Then
                            If LSize <= 3 Then
                                LMirPoint = 1
                            ElseIf LSize = 4 Then
                                LMirPoint = 0.75
                            ElseIf LSize = 5 Then
                                LMirPoint = 0.5
                            Else
                                LMirPoint = 0.1
                            End If
                        End If
                        If (ROpen >= RCoreStartPos) And (RClose <= RCoreEndPos) Then
                            If RSize <= 3 Then
                                RMirPoint = 1
                            ElseIf RSize = 4 Then
                                RMirPoint = 0.75
                            ElseIf RSize = 5 Then
                                RMirPoint = 0.5
                            Else
                                RMirPoint = 0.1
                            End If
                        End If
                    End If

                    If Not IsNothing(LMirPoint) Then
                        If LMirPoint < LMaxMir Then LMaxMir = LMirPoint
                    End If

                    If Not IsNothing(RMirPoint) Then
                        If RMirPoint < RMaxMir Then RMaxMir = RMirPoint
                    End If

                Next
            End If

            LMirPointTotal = LParam * LMaxMir
            RMirPointTotal = RParam * RMaxMir

            ' The returned value is the best window score over all offsets and both sides, or 0
            ' when none fit.
            If LMirPointTotal > AXScore Then AXScore = LMirPointTotal
            If RMirPointTotal > AXScore Then AXScore = RMirPointTotal

        Next

        Return AXScore

    End Function

End Module
