' Summarises lists of Double values by count, minimum, maximum, mean, median and population
' standard deviation, and turns those figures into text. AverageStatistics holds the figures in
' protected fields filled by Calculate, and its properties let callers read or overwrite them.
' AverageStatisticsList keeps its own Values list, and CalculateStatistics must be called after
' adding values before the figures change. PlotStatisticsList adds a selected minimum/maximum
' window that snaps back to the computed range after each calculation. MeanData is a separate,
' detached copy of the figures without median, name or mode, and changing the source later does
' not change it.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.IO
Imports System.Text
Public Class AGMath
    Public Class Statistics

        Public Class PlotStatisticsList
            Inherits AverageStatisticsList

            ''' <summary>
            ''' Window bounds start at 0 and are set only by the property setters or
            ''' ResetSelectedRange.
            ''' </summary>
            Private _Min As Double
            Private _Max As Double

            Public Sub New()
                MyBase.New("")
            End Sub

            Public Property SelectedMinimum As Double
                Get
                    Return _Min
                End Get
                Set(value As Double)
                    _Min = value
                End Set
            End Property
            Public Property SelectedMaximum As Double
                Get
                    Return _Max
                End Get
                Set(value As Double)
                    _Max = value
                End Set
            End Property

            ''' <summary>
            ''' Always recalculate before resetting: the window takes its bounds from the freshly
            ''' computed Minimum and Maximum, and would keep stale values if the order were
            ''' reversed.
            ''' </summary>
            Public Sub CalculateStatistics()
                ' Runs the base calculation directly on Values, so the window reset below cannot
                ' be skipped by this path.
                Calculate(Values)
                ResetSelectedRange()
            End Sub

            Public Sub ResetSelectedRange()
                _Min = Minimum
                _Max = Maximum
            End Sub
        End Class

        Public Class AverageStatisticsList
            Inherits AverageStatistics
            ''' <summary>
            ''' VB is case-insensitive, so constructor parameters named "values" hide this field;
            ''' the constructors reach it through Me.Values.
            ''' </summary>
            Public Values As New List(Of Double)

            Public Sub New(values As IEnumerable(Of Double), Optional Name As String = "")

                MyBase.New(Name)

                ' Here "values" is the parameter, not the field.
                For Each value As Double In values
                    Me.Values.Add(value)
                Next
                ' The statistics are ready as soon as construction finishes; the Name-only
                ' overload below leaves every figure at 0 until CalculateStatistics is called.
                CalculateStatistics()

            End Sub
            Public Sub New(values As List(Of Double), Optional Name As String = "")

                MyBase.New(Name)
                ' AddRange copies the elements, so later changes to the caller's list do not reach
                ' Values.
                Me.Values.AddRange(values)
                CalculateStatistics()

            End Sub
            Public Sub New(Optional Name As String = "")

                MyBase.New(Name)

            End Sub
            Public Overrides Sub Clear()
                ' Clears the computed figures and then the stored values; Mode, Name and Tag are
                ' kept.
                MyBase.Clear()
                Values.Clear()
            End Sub
            Public Overrides ReadOnly Property Count As Integer
                Get
                    ' The count is taken live from Values, so it can differ from the computed
                    ' figures after Add and before the next CalculateStatistics.
                    Return Values.Count
                End Get
            End Property

            Public Sub Add(value As Double)
                ' Only stores the value; Minimum, Mean and the other figures stay as they were
                ' until CalculateStatistics runs.
                Values.Add(value)

            End Sub
            Public Sub CalculateStatistics()
                MyBase.Calculate(Values)
            End Sub

            ''' <summary>
            ''' Parses the text through the base operator, then copies the summary figures into a
            ''' new list instance. Values is left empty, so only the summary is carried over.
            ''' </summary>
            Public Shared Shadows Narrowing Operator CType(value As String) As AverageStatisticsList
                Dim copy As AverageStatistics = CType(value, AverageStatistics)
                Dim result As AverageStatisticsList
                result = New AverageStatisticsList("")
                result.Mode = copy.Mode
                result.Minimum = copy.Minimum
                result.Maximum = copy.Maximum
                result.Median = copy.Median
                result.Mean = copy.Mean
                result.StDev = copy.StDev
                ' _Count is written directly because Count has no setter.
                result._Count = copy.Count
                result.Name = copy.Name
                Return result
            End Operator

        End Class

        Public Class AverageStatistics

            Public Mode As AverageMode = AverageMode.Mean
            Protected _Maximum As Double
            Protected _Minimum As Double
            Protected _Median As Double
            Protected _Mean As Double
            Protected _StDev As Double
            Protected _Count As Integer
            Private _Name As String
            Public Tag As Object
            ''' <summary>
            ''' Value returned by StDevPercent when the mean is 0 but the deviation is not, in place
            ''' of a division by zero.
            ''' </summary>
            Public DivisionByZeroSurrogate As Double = 1000000

            Public Enum AverageMode
                Mean = 0
                Median = 1
            End Enum

            Public Sub New(values As IEnumerable(Of Double), Optional Name As String = "")
                Me.Name = Name
                ' A null sequence leaves every figure at its default of 0 and sets only the name.
                If IsNothing(values) Then Return
                Dim list As New List(Of Double)
                For Each value As Double In values
                    list.Add(value)
                Next
                Calculate(list)
            End Sub
            Public Sub New(values As List(Of Double), Optional Name As String = "")
                Me.Name = Name
                If IsNothing(values) Then Return
                Calculate(values)
            End Sub
            Public Sub New(Optional Name As String = "")
                Me.Name = Name
            End Sub
            Public Property Name As String
                Get
                    Return _Name
                End Get
                Set(value As String)
                    _Name = value
                End Set
            End Property
            Public Overridable Sub Clear()
                _Maximum = 0.0
                _Minimum = 0.0
                _Median = 0.0
                _Mean = 0.0
                _StDev = 0.0
                _Count = 0
            End Sub

            ''' <summary>
            ''' A single pass finds the extremes and the sum, and builds a copy for sorting, so the
            ''' caller's list keeps its order. A second pass then sums the squared deviations.
            ''' Example: 2,4,4,4,5,5,7,9 gives mean 40/8=5, squared-deviation sum 32, StDev
            ''' sqrt(32/8)=2, and median 4.5.
            ''' </summary>
            Protected Overridable Sub Calculate(values As List(Of Double))
                Dim copy As New List(Of Double)
                ' The count is set before the empty check, so an empty list reports a count of 0
                ' along with all-zero figures.
                _Count = values.Count
                If values.Count > 0 Then 'Solo se la lista di valori non è vuota
                    Dim temp As Double
                    _Maximum = values(0)
                    _Minimum = values(0)
                    For Each val As Double In values
                        If val > _Maximum Then
                            _Maximum = val
                        End If
                        If val < _Minimum Then
                            _Minimum = val
                        End If
                        temp += val
                        copy.Add(val)
                    Next
                    ' The mean must be stored here, before the deviation loop, because that loop
                    ' reads it back through the Mean property.
                    _Mean = temp / copy.Count
                    copy.Sort()
                    ' The median position is counted from 1. An odd count of 5 gives 3.0, so the
                    ' code picks copy(2). An even count of 4 gives 2.5, so the code averages
                    ' copy(1) and copy(2).
                    Dim middle As Single = CSng((copy.Count + 1) / 2)
                    If (middle - Int(middle)) = 0 Then
                        _Median = CDbl(copy(CInt(middle - 1)))
                    Else
                        _Median = (CDbl(copy(CInt(Int(middle) - 1))) + CDbl(copy(CInt(Int(middle))))) / 2
                    End If

                    temp = 0
                    For Each val As Double In values
                        temp += (val - Mean) ^ 2
                    Next
                    ' Divides by the count, not by count minus 1, so this is the population
                    ' standard deviation; a single value gives 0.
                    _StDev = (temp / copy.Count) ^ 0.5
                Else     'Se il DATARANGE è vuoto
                    _Maximum = 0.0
                    _Minimum = 0.0
                    _Median = 0.0
                    _StDev = 0.0
                    _Mean = 0.0
                End If
            End Sub

            Public Property Maximum As Double
                Get
                    Return _Maximum
                End Get
                Set(value As Double)
                    _Maximum = value
                End Set
            End Property
            Public Property Minimum As Double
                Get
                    Return _Minimum
                End Get
                Set(value As Double)
                    _Minimum = value
                End Set
            End Property
            Public ReadOnly Property Range As Double
                Get
                    ' Computed from the properties on each read, so it follows any value set
                    ' through the Maximum or Minimum setters.
                    Return Maximum - Minimum
                End Get
            End Property
            Public ReadOnly Property NormalizedRange As Double
                Get
                    ' When StDev is 0, Double division gives Infinity or NaN instead of raising an
                    ' error; the two properties below behave the same way.
                    Return (Maximum - Minimum) / StDev
                End Get
            End Property
            Public ReadOnly Property NormalizedMinimum As Double
                Get
                    Return (Minimum - Mean) / StDev
                End Get
            End Property
            Public ReadOnly Property NormalizedMaximum As Double
                Get
                    Return (Maximum - Mean) / StDev
                End Get
            End Property
            Public Property Median As Double
                Get
                    Return _Median
                End Get
                Set(value As Double)
                    _Median = value
                End Set
            End Property
            Public Property Mean As Double
                Get
                    Return _Mean
                End Get
                Set(value As Double)
                    _Mean = value
                End Set
            End Property
            Public Property StDev As Double
                Get
                    Return _StDev
                End Get
                Set(value As Double)
                    _StDev = value
                End Set
            End Property
            ''' <summary>
            ''' Coefficient of variation in percent: mean 50 and StDev 5 give 10. A negative mean
            ''' gives a negative result.
            ''' </summary>
            Public ReadOnly Property StDevPercent As Double
                Get
                    If Mean <> 0.0# Then Return 100 * _StDev / Mean
                    ' Zero mean with zero spread counts as no variation.
                    If _StDev = 0.0# Then Return 0.0#
                    Return DivisionByZeroSurrogate
                End Get
            End Property
            Public Overridable ReadOnly Property Count As Integer
                Get
                    Return _Count
                End Get
            End Property

            Public Function PercentofAverage(value As Double, Optional FractDigits As Integer = 0) As Double
                ' Restituisce il valore come percentuale sulla media
                Return PercentofAverage(value, Mode, FractDigits)
            End Function
            ''' <summary>
            ''' Example: value 50 against mean 200 gives 25. The chosen average is used only when it
            ''' is positive; a zero or negative average returns 0.
            ''' </summary>
            Public Function PercentofAverage(value As Double, Mode As AverageMode, Optional FractDigits As Integer = 0) As Double
                ' Restituisce il valore come percentuale sulla media
                If Mode = AverageMode.Mean Then
                    If _Mean > 0.0# Then Return Math.Round(value / _Mean * 100.0#, FractDigits)
                    Return 0.0#
                ElseIf Mode = AverageMode.Median Then
                    If _Median > 0.0# Then Return Math.Round(value / _Median * 100.0#, FractDigits)
                    Return 0.0#
                Else
                    ' Reached only for a Mode outside the two defined enum values; Nothing
                    ' converts to 0 as a Double.
                    Return Nothing
                End If
            End Function

            ''' <summary>
            ''' Writes one "Label:&lt;tab&gt;value" line per figure, which is the layout the
            ''' String-to-AverageStatistics operator below reads back. Numbers use the current
            ''' culture's formatting.
            ''' </summary>
            Public Shared Shadows Narrowing Operator CType(value As AverageStatistics) As String  'Converte in STRING
                Dim s As New StringBuilder ''''''La classe StringBuilder è più efficente nel concatenare le Stringhe
                s.AppendLine("Name:" & vbTab & value.Name)
                s.AppendLine("Count:" & vbTab & value.Count.ToString())
                ' Mode is written as its numeric value so that the parser can read it back with
                ' CInt.
                s.AppendLine("Mode:" & vbTab & Val(value.Mode).ToString())
                s.AppendLine("Minimum:" & vbTab & value.Minimum.ToString)
                s.AppendLine("Maximum:" & vbTab & value.Maximum.ToString)
                s.AppendLine("Median:" & vbTab & value.Median.ToString)
                s.AppendLine("Mean:" & vbTab & value.Mean.ToString)
                s.AppendLine("StDev:" & vbTab & value.StDev.ToString)
                Return s.ToString
            End Operator

            ''' <summary>
            ''' Reads line by line and splits each line at the first tab only, so a name containing
            ''' tabs survives. Unknown labels are skipped, and figures that are absent keep their
            ''' defaults.
            ''' </summary>
            Public Shared Shadows Narrowing Operator CType(value As String) As AverageStatistics  'Converte da STRING
                Dim buffer As String
                Dim temp() As String
                Dim reader As New StringReader(value)
                Dim cls As New AverageStatistics("")
                While True
                    buffer = reader.ReadLine
                    If IsNothing(buffer) Then Exit While
                    ' At most two parts are returned, with the label in part 0 and the rest of the
                    ' line in part 1.
                    temp = Split(buffer, vbTab, 2)
                    Select Case temp(0)
                        Case "Mode:"
                            ' Mode is stored as its number, as written by the operator above.
                            cls.Mode = CType(CInt(temp(1)), AverageMode)
                        Case "Minimum:"
                            ' CDbl parses using the current culture, matching the formatting used
                            ' when the text was written.
                            cls.Minimum = CDbl(temp(1))
                        Case "Maximum:"
                            cls.Maximum = CDbl(temp(1))
                        Case "Median:"
                            cls.Median = CDbl(temp(1))
                        Case "Mean:"
                            cls.Mean = CDbl(temp(1))
                        Case "StDev:"
                            cls.StDev = CDbl(temp(1))
                        Case "Count:"
                            ' _Count is written directly because Count has no setter.
                            cls._Count = CInt(temp(1))
                        Case "Name:"
                            cls.Name = temp(1)
                    End Select
                End While
                Return cls
            End Operator

            Public Function MeanText(Optional DecimalPlaces As Integer = 3) As String
                ' Example: Mean 5.12345 and StDev 0.5 with 3 places give "5.123 (+/- 0.5)".
                ' Math.Round uses round-half-to-even by default.
                Return Math.Round(Mean, DecimalPlaces).ToString & " (+/- " & Math.Round(StDev, DecimalPlaces).ToString & ")"
            End Function

            ''' <summary>
            ''' Builds a header row and a value row separated by tabs, preceded by a "Name:" line
            ''' when a name is set. The full form has Count, Median, Mean and Stdev; the simple form
            ''' has one average picked by Mode and then Stdev. The string is returned typed as
            ''' Object.
            ''' </summary>
            Public Function ToText(Optional DecimalPlaces As Integer = 3, Optional SimpleMode As Boolean = False) As Object
                Dim s As New StringBuilder
                If Name <> "" Then s.AppendLine(Name & ":")
                If SimpleMode = False Then s.Append("Count")
                If Not SimpleMode Then
                    s.Append(vbTab & "Median")
                    s.Append(vbTab & "Mean")
                ElseIf Mode = 1 Then
                    s.Append("Median")
                Else
                    s.Append("Mean")
                End If
                s.Append(vbTab & "Stdev")
                s.AppendLine()
                ' The value row mirrors the header's branches exactly, so the columns stay
                ' aligned.
                If SimpleMode = False Then s.Append(Count)
                If Not SimpleMode Then
                    s.Append(vbTab & Math.Round(Median, DecimalPlaces))
                    s.Append(vbTab & Math.Round(Mean, DecimalPlaces))
                ElseIf Mode = 1 Then
                    s.Append(Math.Round(Median, DecimalPlaces))
                Else
                    s.Append(Math.Round(Mean, DecimalPlaces))
                End If

                s.Append(vbTab & Math.Round(StDev, DecimalPlaces))
                Return s.ToString
            End Function

        End Class


        ''' <summary>
        ''' Holds figures that are independent of the source statistics once constructed.
        ''' </summary>
        Public Class MeanData

            Protected _Maximum As Double, _Minimum As Double
            Protected _Mean As Double
            Protected _StDev As Double
            Protected _Count As Integer


            Public Sub New()

            End Sub
            ''' <summary>
            ''' Copies the current figures once; median, name, mode and tag are not kept.
            ''' </summary>
            Public Sub New(stats As AverageStatistics)
                _Maximum = stats.Maximum
                _Minimum = stats.Minimum
                _Mean = stats.Mean
                _StDev = stats.StDev
                _Count = stats.Count
            End Sub
            Public Sub New(Count As Integer, Minimum As Double, Maximum As Double, Mean As Double, StDev As Double)
                _Maximum = Maximum
                _Minimum = Minimum
                _Mean = Mean
                _StDev = StDev
                _Count = Count
            End Sub

            Public Property Maximum As Double
                Get
                    Return _Maximum
                End Get
                Set(value As Double)
                    _Maximum = value
                End Set
            End Property
            Public Property Minimum As Double
                Get
                    Return _Minimum
                End Get
                Set(value As Double)
                    _Minimum = value
                End Set
            End Property
            Public Property Mean As Double
                Get
                    Return _Mean
                End Get
                Set(value As Double)
                    _Mean = value
                End Set
            End Property
            Public Property StDev As Double
                Get
                    Return _StDev
                End Get
                Set(value As Double)
                    _StDev = value
                End Set
            End Property
            Public Property Count As Integer
                Get
                    Return _Count
                End Get
                Set(value As Integer)
                    _Count = value
                End Set
            End Property


        End Class
    End Class

End Class
