' Represents an RNA hairpin as an ordered list of base-paired helices parsed from a dot-bracket
' fold string, with bulges derived on demand as the gaps between neighbouring helices. The
' StemLoop.FoldString setter fills Helices from the outermost (proximal, index 0) to the innermost
' (distal) helix that closes the terminal loop, and every loop, bulge and distance measure reads
' that order. SetMinLoopSize edits the distal helix in place. GetStatistics calls it on each input
' loop, then gathers per-loop bulge and helix figures into summary rows and 0–100 histograms as
' tab-separated text.
Imports System.Text.RegularExpressions
Imports System.Text

Public Class RNAStructure
    ''' <summary>
    ''' P5 names the arm built from '(' runs and P3 the arm built from ')' runs in StemLoop; the
    ''' values are single bits, so they can be combined.
    ''' </summary>
    <Flags()> Enum eStemArm
        P5 = 1
        P3 = 2
    End Enum

    ''' <summary>
    ''' Both is the union of the two arm bits (3), while Any (0) and None (4) share no bit with P5
    ''' or P3.
    ''' </summary>
    <Flags()> Enum eStemArmSelection
        Any = 0
        P5 = eStemArm.P5
        P3 = eStemArm.P3
        Both = eStemArm.P3 Or eStemArm.P5
        None = 4
    End Enum

    Enum eStemLoopRegion
        Extension   'Unpaired nucleotides located outside of helical region.
        Helix       'Double stranded regions between hairpin loops.
        Bulge       'Region between to helical elements. May be symetric or asymetric.
        [Loop]      'Unpaired loop at the end (3') of the distal helical element.
    End Enum

    <FlagsAttribute()>
    Enum eStemRegion
        Helix = eStemLoopRegion.Helix
        Bulge = eStemLoopRegion.Bulge
    End Enum

    ''' <summary>
    ''' Tested bitwise in GetRegions: Helix (1) and Bulge (2) each select one kind and Both (3)
    ''' selects both, while Any (0) and None (4) match neither bit, so GetRegions returns an empty
    ''' list for them.
    ''' </summary>
    <FlagsAttribute()>
    Enum eStemRegionSelection
        Any = 0
        Helix = eStemRegion.Helix
        Bulge = eStemRegion.Bulge
        Both = eStemRegion.Bulge Or eStemRegion.Helix
        None = 4
    End Enum

    ''' <summary>
    ''' A pair of facing segments, one on each arm, tagged as a helix or a bulge; for a helix the
    ''' two segments pair base for base, for a bulge they are the unpaired gaps on each side and may
    ''' differ in length or be empty.
    ''' </summary>
    Public Class StemRegion
        Private _Type As eStemRegion
        Private _P5 As Region
        Private _P3 As Region

        Sub New(ByVal Start5 As Integer, ByVal Length5 As Integer, ByVal Start3 As Integer, ByVal Length3 As Integer, ByVal Type As eStemRegion)
            _P5 = New Region(Start5, Length5)
            _P3 = New Region(Start3, Length3)
            _Type = Type
        End Sub

        Property P5 As Region
            Get
                Return _P5
            End Get
            Set(ByVal value As Region)
                _P5 = value
            End Set
        End Property

        Property P3 As Region
            Get
                Return _P3
            End Get
            Set(ByVal value As Region)
                _P3 = value
            End Set
        End Property

        ReadOnly Property MinLength As Integer
            Get
                Return Math.Min(P5.Length, P3.Length)
            End Get
        End Property

        ReadOnly Property MaxLength As Integer
            Get
                Return Math.Max(P5.Length, P3.Length)
            End Get
        End Property

        ReadOnly Property TotalLength As Integer
            Get
                Return P5.Length + P3.Length
            End Get
        End Property

        ''' <summary>
        ''' Example: a bulge with P5 length 0 and P3 length 2 gives MinLength 0, MaxLength 2,
        ''' TotalLength 2 and LengthDifference 2.
        ''' </summary>
        ReadOnly Property LengthDifference As Integer
            Get
                Return Math.Abs(P5.Length - P3.Length)
            End Get
        End Property

        ''' <summary>
        ''' True when nuc falls inside either arm, both ends inclusive; a zero-length arm has End =
        ''' Start - 1 and so contains nothing.
        ''' </summary>
        ReadOnly Property Contains(ByVal nuc As Integer) As Boolean
            Get
                If nuc < _P5.Start OrElse nuc > _P5.End Then
                    If nuc < _P3.Start OrElse nuc > _P3.End Then
                        Return False
                    End If
                End If
                Return True
            End Get
        End Property

        ReadOnly Property IsSymetric As Boolean
            Get
                Return _P5.Length = _P3.Length
            End Get
        End Property

    End Class

    Public Class Region
        Private _Start As Integer
        Private _Length As Integer

        Sub New(ByVal Start As Integer, ByVal Length As Integer)
            _Start = Start
            _Length = Length
        End Sub

        Property Start As Integer
            Get
                Return _Start
            End Get
            Set(ByVal value As Integer)
                _Start = value
            End Set
        End Property
        Property Length As Integer
            Get
                Return _Length
            End Get
            Set(ByVal value As Integer)
                _Length = value
            End Set
        End Property
        
        ''' <summary>
        ''' Inclusive last position: Start 5 and Length 3 give End 7; Length 0 gives Start - 1, so
        ''' For loops from Start to End run zero times.
        ''' </summary>
        ReadOnly Property [End] As Integer
            Get
                Return _Start + _Length - 1
            End Get
        End Property
    End Class

    Public Class StemLoop
        ''' <summary>
        ''' Per-arm count, seeded to 0 for P5 and P3 by both constructors.
        ''' </summary>
        Public Extensions As New Dictionary(Of eStemArm, Integer)
        ''' <summary>
        ''' Ordered from proximal (outermost, index 0) to distal (innermost, next to the terminal
        ''' loop) once FoldString has been set.
        ''' </summary>
        Public Helices As New List(Of StemRegion)
        

        Sub New()
            ' With no helices yet, the getter yields an empty string, and passing it through the
            ' setter leaves Helices empty.
            Me.FoldString = FoldString 'Loads proper values

            For Each stemarm As eStemArm In {eStemArm.P5, eStemArm.P3}
                Extensions.Add(stemarm, 0)
            Next
        End Sub
        Sub New(ByVal Foldstring As String)
            For Each stemarm As eStemArm In {eStemArm.P5, eStemArm.P3}
                Extensions.Add(stemarm, 0)
            Next

            ' Me. is required because the parameter, matched case-insensitively, hides the
            ' property.
            Me.Foldstring = Foldstring  'Loads proper values
        End Sub

        ReadOnly Property Length As Integer
            Get
                ' Last position of the proximal helix's closing arm plus one; with no helices the
                ' getter ends without a Return and yields 0.
                If Helices.Count > 0 Then Return Helices(0).P3.End + 1
            End Get
        End Property

        Property FoldString As String
            Get
                ' Builds Length characters, all '.', then overwrites each helix arm with '(' or
                ' ')'; unpaired positions after the proximal helix are not reproduced.
                Dim returnstring((Length - 1)) As Char

                For i = 0 To returnstring.Length - 1
                    returnstring(i) = "."c
                Next

                For Each helixregion In Helices
                    For i = helixregion.P5.Start To helixregion.P5.End
                        returnstring(i) = "("c
                    Next

                    For i = helixregion.P3.Start To helixregion.P3.End
                        returnstring(i) = ")"c
                    Next
                Next

                Return New String(returnstring)
            End Get
            Set(ByVal value As String)
                Dim outregions As List(Of Region)
                Dim inregions As List(Of Region)

                ' Outer spaces and dots are removed before matching, so every stored position
                ' counts from the first remaining character rather than from the start of the
                ' given string.
                value = value.Trim({" "c, "."c})
                Helices.Clear()
                inregions = New List(Of Region)
                outregions = New List(Of Region)

                ' Each match is one maximal run of identical brackets; the '(' runs go into
                ' inregions and the ')' runs into outregions.
                Dim outmatches As MatchCollection = Regex.Matches(value, "\(+")
                Dim inmatches As MatchCollection = Regex.Matches(value, "\)+")

                For Each reg As Match In outmatches
                    inregions.Add(New Region(reg.Index, reg.Length))
                Next

                For Each reg As Match In inmatches
                    outregions.Add(New Region(reg.Index, reg.Length))
                Next

                ' Pairs the last '(' run with the first ')' run, which face each other across the
                ' loop, working outward; when runs differ in length, the longer one keeps its
                ' unmatched remainder for the next pass. Example: "(((..))..)" gives the '(' run
                ' (0,3) and the ')' runs (5,2) and (9,1); the first pass makes helix 1..2/5..6 and
                ' shrinks the '(' run to (0,1), and the second pass makes helix 0/9. Unmatched
                ' runs are dropped once either list empties.
                While True
                    If inregions.Count = 0 AndAlso outregions.Count = 0 Then Exit While
                    If inregions.Count = 0 OrElse outregions.Count = 0 Then Exit While
                    Dim outstart As Integer = inregions(inregions.Count - 1).Start
                    Dim outlen As Integer = inregions(inregions.Count - 1).Length

                    Dim instart As Integer = outregions(0).Start
                    Dim inlen As Integer = outregions(0).Length

                    ' Parsed helices are appended to Helices, which was cleared before parsing
                    ' began.
                    If outlen = inlen Then
                        Helices.Add(New StemRegion(outstart, outlen, instart, inlen, eStemRegion.Helix))
                        inregions.RemoveAt(inregions.Count - 1)
                        outregions.RemoveAt(0)
                    ElseIf outlen > inlen Then
                        ' The 3' end of the longer '(' run is the part next to the loop, so the
                        ' helix starts outlen - inlen into the run, and the run keeps its 5'
                        ' remainder.
                        Helices.Add(New StemRegion(outstart + (outlen - inlen), inlen, instart, inlen, eStemRegion.Helix))
                        inregions(inregions.Count - 1).Length -= inlen
                        outregions.RemoveAt(0)
                    ElseIf inlen > outlen Then
                        Helices.Add(New StemRegion(outstart, outlen, instart, outlen, eStemRegion.Helix))
                        inregions.RemoveAt(inregions.Count - 1)
                        ' The 5' end of the longer ')' run faces the loop, so its start moves past
                        ' the positions just paired.
                        outregions(0).Start += outlen
                        outregions(0).Length -= outlen
                    End If

                End While

                ' Pairs were found innermost first; reversing puts the proximal helix at index 0.
                Helices.Reverse()
            End Set
        End Property

        ReadOnly Property Bulges As List(Of StemRegion)
            Get
                Return GetBulges()
            End Get
        End Property

        Function GetBulges() As List(Of StemRegion)
            ' -1, like any value not above 0, disables the loop-distance cutoff in GetRegions.
            Return GetBulges(-1)
        End Function

        Function GetBulges(ByVal MaxLoopDistance As Integer) As List(Of StemRegion)
            Return GetRegions(MaxLoopDistance, eStemRegionSelection.Bulge)
        End Function

        Function GetHelices() As List(Of StemRegion)
            Return GetHelices(-1)
        End Function

        Function GetHelices(ByVal MaxLoopDistance As Integer) As List(Of StemRegion)
            Return GetRegions(MaxLoopDistance, eStemRegionSelection.Helix)
        End Function

        Function GetRegions() As List(Of StemRegion)
            Return GetRegions(-1, eStemRegionSelection.Both)
        End Function

        ''' <summary>
        ''' Walks Helices from distal to proximal, adding each helix and the bulge between it and
        ''' the next outer helix as the selection allows, then reverses, so the result runs proximal
        ''' to distal with helices and bulges interleaved. With MaxLoopDistance above 0, the walk
        ''' stops at the first helix whose smaller distance to the loop exceeds the limit, or right
        ''' after a helix whose distance plus 5' length reaches it, so no bulge outside that helix
        ''' is added.
        ''' </summary>
        Function GetRegions(ByVal MaxLoopDistance As Integer, ByVal type As eStemRegionSelection) As List(Of StemRegion)
            Dim LoopDist As Integer

            Dim bulgelist As New List(Of StemRegion)

            For i = Helices.Count - 1 To 0 Step -1
                If MaxLoopDistance > 0 Then
                    LoopDist = MinLoopDistance(Helices(i))
                    If LoopDist > MaxLoopDistance Then Exit For
                End If
                If (type And eStemRegionSelection.Helix) = eStemRegionSelection.Helix Then bulgelist.Add(Helices(i))
                If MaxLoopDistance > 0 AndAlso LoopDist + Helices(i).P5.Length >= MaxLoopDistance Then Exit For  'Exit For If helix too long to fit into loop
                If i <= 0 Then Exit For

                ' The bulge spans the gaps between helix i-1 and helix i on each arm, and either
                ' side may be 0. Example with helices 0/9 and 1..2/5..6: the P5 side starts at 1
                ' with length 1 - 0 - 1 = 0, and the P3 side starts at 7 with length 9 - 6 - 1 =
                ' 2.
                If (type And eStemRegionSelection.Bulge) = eStemRegionSelection.Bulge Then bulgelist.Add(New StemRegion(Helices(i - 1).P5.End + 1, Helices(i).P5.Start - Helices(i - 1).P5.End - 1, Helices(i).P3.End + 1, Helices(i - 1).P3.Start - Helices(i).P3.End - 1, eStemRegion.Bulge))
            Next
            

            bulgelist.Reverse()
            Return bulgelist
        End Function

        ''' <summary>
        ''' Helices(0) throws when Helices is empty, as do DistalHelix and every loop measure built
        ''' on it.
        ''' </summary>
        Function ProximalHelix() As StemRegion
            Return Helices(0)
        End Function

        Function DistalHelix() As StemRegion
            Return Helices(Helices.Count - 1)
        End Function

        ''' <summary>
        ''' Unpaired positions between the arms of the distal helix: helix 1..2/5..6 gives 5 - 2 - 1
        ''' = 2.
        ''' </summary>
        ReadOnly Property LoopSize As Integer
            Get
                Return DistalHelix.P3.Start - DistalHelix.P5.End - 1
            End Get
        End Property

        ReadOnly Property [Loop] As Region
            Get
                Return New Region(DistalHelix.P5.End + 1, DistalHelix.P3.Start - DistalHelix.P5.End - 1)
            End Get
        End Property

        ''' <summary>
        ''' 0 inside the terminal loop; otherwise the number of positions strictly between nuc and
        ''' the nearer loop edge, so loop 3..4 and nuc 1 give 1.
        ''' </summary>
        Function LoopDistance(ByVal nuc As Integer) As Integer
            With [Loop]
                If nuc < .Start Then Return (.Start - nuc - 1)
                If nuc > .End Then Return (nuc - .End - 1)
            End With
            Return 0
        End Function

        ''' <summary>
        ''' Returns the stretches from the region's inner ends to the loop on each arm, counting
        ''' every position in between, paired or not; for helix 0/9 and loop 3..4 these are 1..2
        ''' (length 2) and 5..8 (length 4), so MinLoopDistance is 2, MaxLoopDistance is 4 and
        ''' LoopDistanceAssymmetry is 2.
        ''' </summary>
        Function LoopDistance(ByVal region As StemRegion) As StemRegion
            With [Loop]
                Return New StemRegion(region.P5.End + 1, .Start - region.P5.End - 1, .End + 1, region.P3.Start - .End - 1, 0)
            End With
        End Function

        Function MaxLoopDistance(ByVal region As StemRegion) As Integer
            With LoopDistance(region)
                Return Math.Max(.P5.Length, .P3.Length)
            End With
        End Function

        Function MinLoopDistance(ByVal region As StemRegion) As Integer
            With LoopDistance(region)
                Return Math.Min(.P5.Length, .P3.Length)
            End With
        End Function

        Function LoopDistanceAssymmetry(ByVal region As StemRegion) As Integer
            With LoopDistance(region)
                Return Math.Abs(.P5.Length - .P3.Length)
            End With
        End Function

        ''' <summary>
        ''' Runs while the loop is below MinLoopSize or, with lonely pairs disallowed, while the
        ''' distal helix has fewer than 2 pairs. A distal helix of one pair, or of two or fewer
        ''' pairs when lonely pairs are disallowed, is removed whole; otherwise it loses one pair at
        ''' its loop end, widening the loop by 2. Stops early, leaving the loop short, when the
        ''' helix to remove is the only one. Example: MinLoopSize 4 with distal helix 1..2/5..6
        ''' (loop 2) gives helix 1/6 and loop 4.
        ''' </summary>
        Sub SetMinLoopSize(ByVal MinLoopSize As Integer, Optional ByVal AllowLonelyPairs As Boolean = True)
            While LoopSize < MinLoopSize OrElse Not AllowLonelyPairs AndAlso DistalHelix.P5.Length < 2
                If Not AllowLonelyPairs AndAlso DistalHelix.P5.Length <= 2 OrElse DistalHelix.P5.Length = 1 Then
                    If Helices.Count = 1 Then Exit While
                    Helices.RemoveAt(Helices.Count - 1)
                Else
                    ' Shortening P5 drops its last position and moving P3.Start drops its first,
                    ' so both removed positions are the ones next to the loop.
                    DistalHelix.P5.Length -= 1
                    DistalHelix.P3.Length -= 1
                    DistalHelix.P3.Start += 1
                End If
            End While
        End Sub

        Enum TrimMode
            MaximumLength
        End Enum

        Public Sub TrimStem(ByVal MaxStemLength As Integer)

        End Sub

        ''' <summary>
        ''' MemberwiseClone copies fields shallowly, so the clone shares Helices, its StemRegion
        ''' objects and Extensions with the original, and SetMinLoopSize or a FoldString assignment
        ''' on either changes both.
        ''' </summary>
        Public Function Clone() As RNAStructure.StemLoop
            Return MemberwiseClone()
        End Function

        ''' <summary>
        ''' For each loop, fills per-loop totals (SLDict) and per-bulge lists (AOLDict, reduced to
        ''' their mean), appends each value to that label's series in StatsArrays and counts it in a
        ''' 101-bin histogram. MinLoopSize above 0 modifies each passed StemLoop in place through
        ''' SetMinLoopSize; MaxStemLen is forwarded as the loop-distance cutoff, and -1 disables it.
        ''' </summary>
        Public Overloads Shared Function GetStatistics(ByVal stemloops As IEnumerable(Of StemLoop), Optional ByVal MaxStemLen As Integer = -1, Optional ByVal MinLoopSize As Integer = -1) As String
            Dim StatsArrays As New Dictionary(Of String, AGMath.Statistics.AverageStatisticsList)
            Dim VMAM_Arrays As New Dictionary(Of String, List(Of Integer))
            Dim output As New StringBuilder

            Dim currentloop As StemLoop
            
            Dim property_types As String() = {
                "Bulges_Count",
                "Bulges_TotalAssym",
                "Bulges_TotalSize",
                "Bulges_TotalSymSize",
                "Helices_TotalAssym",
                "Helices_BaseAssym",
                "Helices_MaxAssym",
                "Stem_Paired",
                "Stem_UnPaired",
                "Stem_PercentPaired",
                "Loop_Size"}

            Dim list_properties As String() = {
                "Bulges_AverSymSize",
                "Bulges_AverAssym",
                "Bulges_AverIndex"}

            Dim SLDict As New Dictionary(Of String, Double)
            Dim AOLDict As New Dictionary(Of String, AGMath.Statistics.AverageStatisticsList)
            ' Every label of both arrays gets a series and 101 zero histogram bins (0 to 100);
            ' list labels also get a reusable per-loop list, and scalar labels get a per-loop
            ' total.
            For Each property_array As String() In {list_properties, property_types}
                For Each label As String In property_array
                    If property_array Is list_properties Then
                        AOLDict.Add(label, New AGMath.Statistics.AverageStatisticsList(""))
                    Else
                        SLDict.Add(label, 0)
                    End If

                    StatsArrays.Add(label, New AGMath.Statistics.AverageStatisticsList(""))
                    VMAM_Arrays.Add(label, New List(Of Integer))
                    For i As Integer = 0 To 100
                        VMAM_Arrays(label).Add(0)
                    Next
                Next
            Next

            For Each currentloop In stemloops
                If MinLoopSize > 0 Then currentloop.SetMinLoopSize(MinLoopSize)

                ' Per-loop accumulators are reset before each loop so that no total carries over
                ' to the next one.
                For Each label As String In AOLDict.Keys
                    AOLDict(label).Clear()
                Next

                For Each label As String In SLDict.Keys.ToArray
                    SLDict(label) = 0
                Next

                If MinLoopSize > 0 Then currentloop.SetMinLoopSize(MinLoopSize)

                
                'Lists
                Dim Bulges As List(Of StemRegion) = currentloop.GetBulges(MaxStemLen)
                Dim Helices As List(Of StemRegion) = currentloop.GetHelices(MaxStemLen)

                For Each bulge As StemRegion In Bulges
                    AOLDict("Bulges_AverSymSize").Add(bulge.MaxLength * 2)
                    AOLDict("Bulges_AverAssym").Add(bulge.LengthDifference)
                    ' Example: a bulge with sides 0 and 2 adds symmetric size 4, asymmetry 2 and
                    ' index 4^2 + 2^3 = 16 + 8 = 24.
                    AOLDict("Bulges_AverIndex").Add((2 * bulge.MaxLength) ^ 2 + bulge.LengthDifference ^ 3)

                    SLDict("Bulges_Count") += 1
                    SLDict("Bulges_TotalAssym") += bulge.LengthDifference
                    SLDict("Bulges_TotalSize") += bulge.TotalLength
                    SLDict("Bulges_TotalSymSize") += bulge.MaxLength * 2

                    SLDict("Stem_UnPaired") += bulge.TotalLength
                Next

                For Each helix As StemRegion In Helices
                    ' This asymmetry is how unevenly the helix sits from the loop on its two arms,
                    ' as measured by LoopDistanceAssymmetry, not a difference between the helix's
                    ' own arm lengths.
                    SLDict("Helices_TotalAssym") += currentloop.LoopDistanceAssymmetry(helix)
                    SLDict("Helices_MaxAssym") = Math.Max(SLDict("Helices_MaxAssym"), currentloop.LoopDistanceAssymmetry(helix))
                    SLDict("Stem_Paired") += helix.TotalLength
                Next

                ' Helices(0) is the outermost helix within the MaxStemLen cutoff; a loop with no
                ' helices makes this index throw.
                SLDict("Helices_BaseAssym") = currentloop.LoopDistanceAssymmetry(Helices(0))
                SLDict("Loop_Size") = currentloop.LoopSize
                ' Paired share of stem positions: 20 paired and 5 bulge positions give 100 * 20 /
                ' 25 = 80.
                SLDict("Stem_PercentPaired") = 100 * SLDict("Stem_Paired") / (SLDict("Stem_Paired") + SLDict("Stem_UnPaired"))

                For Each label As String In AOLDict.Keys
                    AOLDict(label).CalculateStatistics()
                Next

                Dim temp As Double
                For Each property_array As String() In {list_properties, property_types}
                    For Each prop As String In property_array
                        If property_array Is list_properties Then
                            AOLDict(prop).CalculateStatistics()
                            temp = AOLDict(prop).Mean
                        Else
                            temp = SLDict(prop)
                        End If
                        ' Each value, including the per-loop mean of each list label, becomes one
                        ' sample in that label's series.
                        StatsArrays(prop).Add(temp)

                        ' Values below 0, or above 100, are left out of the histogram.
                        temp = Math.Floor(temp)
                        ' The bin index is the floored value, so 2.7 is counted in bin 2.
                        If temp >= 0 AndAlso temp <= VMAM_Arrays(prop).Count - 1 Then
                            VMAM_Arrays(prop)(temp) += 1
                        End If
                    Next
                Next
            Next

            ' Summaries are computed once, after all loops, over one sample per loop for each
            ' label.
            For Each stats As AGMath.Statistics.AverageStatisticsList In StatsArrays.Values
                stats.CalculateStatistics()
            Next

            output.AppendLine("MinLoopSize:" & vbTab & MinLoopSize & vbTab & vbTab & "Total Count:" & vbTab & stemloops.Count)
            output.AppendLine("MaxStemLen:" & vbTab & MaxStemLen)
            output.AppendLine()

            ' Two header rows split each label at '_' into its group and measure names; every row
            ' walks StatsArrays.Keys the same way, so columns line up across the header, summary
            ' and histogram rows.
            For Each sv In StatsArrays.Keys
                output.Append(vbTab & Split(sv, "_")(0))
            Next
            output.AppendLine()
            For Each sv In StatsArrays.Keys
                output.Append(vbTab)
                If sv.Contains("_") Then output.Append(Split(sv, "_")(1))
            Next
            output.AppendLine()
            
            output.Append("Mean")
            For Each sv In StatsArrays.Keys
                output.Append(vbTab & StatsArrays(sv).Mean)
            Next
            output.AppendLine()

            output.Append("StDev")
            For Each sv In StatsArrays.Keys
                output.Append(vbTab & StatsArrays(sv).StDev)
            Next
            output.AppendLine()

            output.Append("Min")
            For Each sv In StatsArrays.Keys
                output.Append(vbTab & StatsArrays(sv).Minimum)
            Next
            output.AppendLine()

            output.Append("Max")
            For Each sv In StatsArrays.Keys
                output.Append(vbTab & StatsArrays(sv).Maximum)
            Next
            output.AppendLine()
            output.AppendLine()

            ' One row per histogram bin from 0 to 100, each column giving how many loops had that
            ' floored value for the label.
            For i As Integer = 0 To 100
                output.Append(i)
                For Each ll As String In StatsArrays.Keys
                    output.Append(vbTab & VMAM_Arrays(ll)(i))
                Next
                output.AppendLine()
            Next

            Return output.ToString
        End Function


    End Class
End Class
