Module Mod_Math

#Region "Methods"


    ''' <summary>
    ''' Elements are read through Val, so non-numeric text counts as 0. An empty array gives NaN
    ''' (0/0 in Double).
    ''' </summary>
    Public Function Average(ByVal DataArr)          ' computes average value

        If IsArray(DataArr) = False Then Return DataArr             ' if no Array is given, return the given value

        Dim AddData As Double
        Dim PointCnt As Integer = UBound(DataArr) + 1
        For CurDataPos = 0 To UBound(DataArr)
            AddData += Val(DataArr(CurDataPos))
        Next

        Average = AddData / PointCnt
    End Function

    ''' <summary>
    ''' Sample deviation with divisor n - 1: {2,4,6} gives average 4, squared sum 8, 8/2 = 4 and
    ''' root 2. A one-element array divides 0 by 0 and gives NaN.
    ''' </summary>
    Public Function StDev(ByVal DataArr, Optional ByVal AverVal = Nothing)      ' computes standard deviation
        If IsArray(DataArr) = False Then Return 0                               ' if no array is given, return 0

        If IsNothing(AverVal) Then AverVal = Average(DataArr)                   ' see if optional average (standard deviation of gese ones are preknown)

        Dim PointCnt As Integer = UBound(DataArr) + 1

        'computing part
        Dim DataSum As Double
        For CurDataPos = 0 To UBound(DataArr)
            DataSum += (Val(DataArr(CurDataPos)) - AverVal) ^ 2
        Next
        StDev = (DataSum / (PointCnt - 1)) ^ 0.5
    End Function

    ''' <summary>
    ''' ByVal still passes the array reference, so the caller's array is overwritten with the
    ''' z-scores; {2,4,6} becomes {-1,0,1}. For a single value, pass both AverVal and StDevVal,
    ''' because otherwise the average is the value itself and the deviation is 0.
    ''' </summary>
    Public Function Normalize(ByVal DataArr, Optional ByVal AverVal = Nothing, _
                              Optional ByVal StDevVal = Nothing)        ' returns a normalized data set with average=0, standard deviation=1

        If IsNothing(AverVal) Then AverVal = Average(DataArr)           ' compute optional values, but look before if these are preknown
        If IsNothing(StDevVal) Then StDevVal = StDev(DataArr, AverVal)

        If IsArray(DataArr) = True Then             ' if data value is array, return data set
            For CurDataPos = 0 To UBound(DataArr)
                DataArr(CurDataPos) = (DataArr(CurDataPos) - AverVal) / StDevVal
            Next
        Else                                        ' single values automatically only return the z score
            DataArr = (DataArr - AverVal) / StDevVal
        End If
        Normalize = DataArr

    End Function

    ''' <summary>
    ''' A StandVal that is Nothing or equal to EmptVal always takes CompVal, whatever CompMode is. A
    ''' Nothing CompVal, or a CompMode outside 1 to 4, leaves StandVal unchanged.
    ''' </summary>
    Public Sub CompVals(ByVal CompVal, ByRef StandVal, ByVal CompMode, Optional ByVal EmptVal = Nothing)              ' compares values to a standvalue (to extremate the value). The standvalue (if it is not the EmptVal) takes the larger value (CompMode=1), the larger or equal value (CompMode=2), the lower value (CompMode=3) or the lower or equal value (CompMode=4)
        If IsNothing(StandVal) = True OrElse (IsNothing(EmptVal) = False AndAlso StandVal = EmptVal) Then       ' if satndard value is equal EmptVal, change the Standvalue with compareValue
            StandVal = CompVal
        ElseIf IsNothing(CompVal) = True Then
        ElseIf CompMode = 1 Then        ' takes larger value
            If CompVal > StandVal Then StandVal = CompVal
        ElseIf CompMode = 2 Then        ' takes larger or equal value (important if EmptVal is not considered and Comparevalue may not change both (negative) infinte values
            If CompVal >= StandVal Then StandVal = CompVal
        ElseIf CompMode = 3 Then        ' takes lower value
            If CompVal < StandVal Then StandVal = CompVal
        ElseIf CompMode = 4 Then        ' takes lower value (or equal) see above
            If CompVal <= StandVal Then StandVal = CompVal
        End If
    End Sub
#End Region

End Module
