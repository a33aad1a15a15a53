''' <summary>
''' Averages of a set of values in the three kinds that the microarray analysis offers. The order of
''' AverageType is that of HairpinArray_AnalyzerClass.AverageType.
''' </summary>
Public Class Mathematical

    Enum AverageType
        Mean = 0
        Median = 1
        Mode = 2
    End Enum

    ''' <summary>
    ''' Mean and median come from AGMath's statistics. The mode is the most frequent value, and of
    ''' values equally frequent the smallest.
    ''' </summary>
    Shared Function Average(ByVal Values As Decimal(), ByVal Type As AverageType) As Decimal
        If Type = AverageType.Mode Then
            Return Values.GroupBy(Function(V) V).OrderByDescending(Function(G) G.Count).ThenBy(Function(G) G.Key).First.Key
        End If
        Dim Stats As New AGMath.Statistics.AverageStatistics(Values.Select(Function(V) CDbl(V)))
        If Type = AverageType.Median Then Return CDec(Stats.Median) Else Return CDec(Stats.Mean)
    End Function

End Class
