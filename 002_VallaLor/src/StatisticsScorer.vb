' Scores hairpin stem-loops against the statistics of a reference set. Train measures each
' reference hairpin in every category: bulge counts, sizes and asymmetries, helix loop-distance
' asymmetry, paired and unpaired stem length, and loop size. It stores the floored values as
' frequency bins plus summary statistics in the reference table. CalculateScoreFactors takes the
' same measures for candidates and turns each value's bin frequency into a factor between 0 and 1.
' It weights these per category and by a master weight, then multiplies them. Scorer, weights and
' table round-trip through strings via narrowing CType operators, and Train or a load must come
' first.
Imports VallaLor.AGMath
Imports VallaLor.AGMath.Statistics

Imports VallaLor.RNAStructure


Public Class StatisticsScorer

  ''' <summary>
  ''' Shared key set for every per-category dictionary in this file; names containing "_Aver" are
  ''' averaged over a hairpin's bulges, the rest are summed, maximized or set directly.
  ''' </summary>
  Public Shared ReadOnly Categories As String() = {"Bulges_Count", "Bulges_AverAssym", "Bulges_AverSize", "Bulges_AverSymSize",
                                                   "Bulges_TotalAssym", "Bulges_TotalSize", "Bulges_TotalSymSize",
                                                   "Bulges_MaxAssym", "Bulges_MaxSize",
                                                   "Bulges_MaxSymSize", "Helices_TotalAssym", "Helices_BaseAssym",
                                                   "Helices_MaxAssym", "Stem_Paired", "Stem_UnPaired",
                                                   "Stem_PercentPaired", "Loop_Size"}


  ''' <summary>
  ''' Sharpens the bin-frequency curve: with ratio r the category factor is 1 - (1 - r)^5, so even
  ''' rare values keep a sizable factor.
  ''' </summary>
  Private _PenaltyExponent As Integer = 5
  ''' <summary>
  ''' At 0 the scoring skips all statistics and every hairpin gets exactly 1.0.
  ''' </summary>
  Private _PenaltyMasterWeight As Double = 0.0
  ''' <summary>
  ''' Starts with one entry per category, all unused, so no category affects the score until
  ''' enabled.
  ''' </summary>
  Private _PenaltyCategoryWeights As New CategoryWeightSettingsCollection
  Private _ReferenceTable As New StemLoopStatisticsTable

  Public ReadOnly Property ReferenceTable As StatisticsScorer.StemLoopStatisticsTable
    Get
      Return _ReferenceTable
    End Get
  End Property
  Public ReadOnly Property PenaltyCategoryWeights As StatisticsScorer.CategoryWeightSettingsCollection
    Get
      Return _PenaltyCategoryWeights
    End Get
  End Property


  ''' <summary>
  ''' Replaces the whole reference table; the loop-size and stem-length limits given here are stored
  ''' and reused when scoring, so candidates are measured the same way.
  ''' </summary>
  Public Sub Train(ReferenceSet As IEnumerable(Of StemLoop), MaxStemLen As Integer, MinLoopSize As Integer)

    _ReferenceTable.CalculateStatistics(ReferenceSet, MaxStemLen, MinLoopSize)

  End Sub

  ''' <summary>
  ''' Both limits come from the trained or loaded table, not from separate scorer settings.
  ''' </summary>
  Public Function MaxStemLen() As Integer
    Return _ReferenceTable.MaxStemLen
  End Function
  Public Function MinLoopSize() As Integer
    Return _ReferenceTable.MinLoopSize
  End Function


  Public Property PenaltyExponent As Integer
    Get
      Return _PenaltyExponent
    End Get
    Set(value As Integer)
      _PenaltyExponent = value
    End Set
  End Property

  Public Property PenaltyMasterWeight As Double
    Get
      Return _PenaltyMasterWeight
    End Get
    Set(value As Double)

      _PenaltyMasterWeight = value
    End Set
  End Property


  Private Shared Function GetPropertyInfos() As List(Of Reflection.PropertyInfo)


  End Function
  ''' <summary>
  ''' Returns the sub settings to xml
  ''' </summary>
  ''' <param name="value"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overloads Shared Narrowing Operator CType(value As StatisticsScorer) As String
    ' Writes a root element named after the runtime type, then one element per writable property,
    ' then the two read-only sub-objects as escaped nested text.
    Dim stream As New IO.StringWriter

    stream.WriteLine("<" & value.GetType().Name & ">")

    Dim typecode As TypeCode


    ' Only PenaltyExponent and PenaltyMasterWeight have setters here; the two read-only objects
    ' are written explicitly below instead.
    For Each fld As Reflection.PropertyInfo In GetType(StatisticsScorer).GetProperties()
      If fld.CanWrite = False Then Continue For

      typecode = XML.GetPropertyTypeCode(fld)

      If typecode <> TypeCode.Empty Then
        stream.WriteLine("<" & fld.Name & ">")
        stream.Write(CStr(fld.GetValue(value, Nothing)))
        stream.Write("</" & fld.Name & ">")
      End If

    Next


    ' Escaping lets the collection's own XML survive as element text; the reader gets it back
    ' through InnerText and parses it again.
    stream.WriteLine("<" & "PenaltyCategoryWeights" & ">")
    stream.Write(XML.GetEscapedXMLText(CType(value.PenaltyCategoryWeights, String)))
    stream.Write("</" & "PenaltyCategoryWeights" & ">")

    ' The table's plain-text format is escaped the same way so tabs and lines come back intact.
    stream.WriteLine("<" & "ReferenceTable" & ">")
    stream.Write(XML.GetEscapedXMLText(CType(value.ReferenceTable, String)))
    stream.Write("</" & "ReferenceTable" & ">")

    stream.WriteLine("</" & value.GetType().Name & ">")

    Return stream.ToString
  End Operator

  ''' <summary>
  ''' Builds a fresh scorer with defaults and overwrites only what the XML provides, including the
  ''' read-only properties that the writer skipped in its property loop.
  ''' </summary>
  Public Overloads Shared Narrowing Operator CType(value As String) As StatisticsScorer

    Dim strvalue As String
    Dim new_value As Object


    Dim Settings As New StatisticsScorer

    Dim xdoc As New System.Xml.XmlDocument
    ' Keeps the loader from resolving external resources such as DTDs referenced by the input.
    xdoc.XmlResolver = Nothing

    xdoc.Load(New IO.StringReader(value))

    For Each prop As Reflection.PropertyInfo In GetType(StatisticsScorer).GetProperties()

      ' Looks up the child element named after the property beneath the root element.
      strvalue = xdoc.FirstChild(prop.Name).InnerText
      If strvalue = "" OrElse strvalue = "" Then Continue For

      If prop.PropertyType Is GetType(StemLoopStatisticsTable) Then
        'Special conversion handling needed for this, make sure I get rid of the "Whitespace issue"


        new_value = CType(strvalue.Trim, StemLoopStatisticsTable)
        ' ReferenceTable has no setter, so the private field is replaced directly.
        Settings._ReferenceTable = new_value

      ElseIf prop.PropertyType Is GetType(CategoryWeightSettingsCollection) Then
        ' The writer puts a line break after each opening tag, so the text starts with whitespace;
        ' without Trim the table parser would fail on its first-line check and return Nothing.
        new_value = CType(strvalue.Trim, CategoryWeightSettingsCollection)
        Settings._PenaltyCategoryWeights = new_value
      Else

        ' Plain properties are converted from text according to their declared type and set
        ' through reflection.
        new_value = XML.GetValue(prop, strvalue)
        prop.SetValue(Settings, new_value, Nothing)

      End If

    Next

    Return Settings
  End Operator

  Private Shared Function GetStatisticsValueDictionary() As Dictionary(Of String, Double)
    ' Fresh dictionary with every category present at 0.0, so later lookups by category never
    ' miss.
    Dim newdict As New Dictionary(Of String, Double)

    For Each item As String In Categories
      newdict.Add(item, 0.0)
    Next

    Return newdict

  End Function

  ''' <summary>
  ''' Convenience overload that allocates its own result dictionary.
  ''' </summary>
  Private Shared Function GetStemLoopStatistics(ByVal hairpin As StemLoop, MaxStemLen As Integer) As Dictionary(Of String, Double)
    Dim output As Dictionary(Of String, Double) = GetStatisticsValueDictionary()
    GetStemLoopStatistics(hairpin, output, MaxStemLen)
    Return output
  End Function
  ''' <summary>
  ''' Fills values in place for one hairpin; this computation must stay identical to the one in
  ''' StemLoopStatisticsTable.CalculateStatistics, or candidate values will land in bins built a
  ''' different way.
  ''' </summary>
  Private Shared Sub GetStemLoopStatistics(ByVal hairpin As StemLoop, ByRef values As Dictionary(Of String, Double), MaxStemLen As Integer)

    Dim Datalist As New Dictionary(Of String, AverageStatisticsList)

    For Each item As String In Categories

      'Make sure a value exists for each category (even if it is zero)
      values(item) = 0.0

      'add averaging datalist for Average types
      If item.Contains("_Aver") Then Datalist.Add(item, New AverageStatisticsList)

    Next

    ' Each bulge adds to the count, the unpaired total and the three averaging lists, and may
    ' raise the running maxima; all maxima start from the 0.0 reset above.
    Dim bulges As List(Of StemRegion) = hairpin.GetBulges(MaxStemLen)

    For Each bulge As StemRegion In bulges
      values("Bulges_Count") += 1
      values("Stem_UnPaired") += bulge.TotalLength

      Datalist("Bulges_AverAssym").Add(bulge.LengthDifference)
      Datalist("Bulges_AverSize").Add(bulge.TotalLength)
      Datalist("Bulges_AverSymSize").Add(2 * bulge.MaxLength)

      values("Bulges_TotalAssym") += bulge.LengthDifference
      values("Bulges_TotalSize") += bulge.TotalLength
      values("Bulges_TotalSymSize") += 2 * bulge.MaxLength

      values("Bulges_MaxAssym") = Math.Max(bulge.LengthDifference, values("Bulges_MaxAssym"))
      values("Bulges_MaxSize") = Math.Max(bulge.TotalLength, values("Bulges_MaxSize"))
      values("Bulges_MaxSymSize") = Math.Max(2 * bulge.MaxLength, values("Bulges_MaxSymSize"))
    Next


    ' Helix lengths feed Stem_Paired, which with Stem_UnPaired gives the paired percentage below.
    Dim helices As List(Of StemRegion) = hairpin.GetHelices(MaxStemLen)
    For Each Helix As StemRegion In helices

      values("Helices_TotalAssym") += hairpin.LoopDistanceAssymmetry(Helix)
      values("Helices_MaxAssym") = Math.Max(values("Helices_MaxAssym"), hairpin.LoopDistanceAssymmetry(Helix))

      values("Stem_Paired") += Helix.TotalLength

    Next


    ' Uses only the first helix the hairpin returns.
    values("Helices_BaseAssym") = hairpin.LoopDistanceAssymmetry(helices(0))
    values("Loop_Size") = hairpin.LoopSize

    ' For example 24 paired and 6 unpaired gives 100 * 24 / 30 = 80.
    values("Stem_PercentPaired") = 100 * values("Stem_Paired") / (values("Stem_Paired") + values("Stem_UnPaired"))

    ' Each "_Aver" category ends up as the mean of its per-bulge values for this hairpin.
    For Each item As String In Datalist.Keys
      Datalist(item).CalculateStatistics()
      values(item) = Datalist(item).Mean
    Next

  End Sub
  ''' <summary>
  ''' Returns one factor per hairpin: 1.0 means no penalty, lower values mean the hairpin's measures
  ''' are rare or unseen in the reference set.
  ''' </summary>
  Public Function CalculateScoreFactors(ByVal stemloops As IEnumerable(Of StemLoop)) As Dictionary(Of StemLoop, Double)

    Dim newdict As New Dictionary(Of StemLoop, Double)

    Dim penalty As Double
    Dim category_penalty As Double

    Dim v As Double
    Dim Count As Integer
    Dim totalcount As Integer
    Dim ratio As Double


    Dim categorycounts As Dictionary(Of String, Integer)


    ' Reused for every hairpin; GetStemLoopStatistics resets each entry before filling it.
    Dim values As Dictionary(Of String, Double) = GetStatisticsValueDictionary()

    categorycounts = New Dictionary(Of String, Integer)

    ' Stores each category's largest bin count, the frequency of its most common value, not the
    ' number of hairpins; ratios below are relative to that peak.
    For Each category As String In Categories
      categorycounts.Add(category, 0)

      For Each v In ReferenceTable.Bins(category).Keys
        categorycounts(category) = Math.Max(categorycounts(category), ReferenceTable.Bins(category)(v))
      Next

    Next


    For Each hairpin As StemLoop In stemloops
      'Now lets calculate some statistics for each hairpin

      penalty = 1.0
      category_penalty = 1.0

      ' With a zero master weight no hairpin is measured or modified, and the blend below yields
      ' 1.0.
      If Not PenaltyMasterWeight = 0.0 Then

        If MinLoopSize() > 0 Then
          ' Applied before measuring, as in training; this changes the caller's hairpin objects.
          hairpin.SetMinLoopSize(MinLoopSize, True)
        End If


        GetStemLoopStatistics(hairpin, values, MaxStemLen)

        For Each category As String In Categories
          ' Skipped categories contribute a factor of 1.
          If PenaltyCategoryWeights(category).Use = False Then Continue For
          If PenaltyCategoryWeights(category).Weight = 0.0 Then Continue For

          ' Floored to match the integer bin keys; 3.7 looks up bin 3.
          v = Math.Floor(values(category))

          If ReferenceTable.Bins(category).ContainsKey(v) = False Then
            ' A value never seen in the reference set gets the harshest factor before weighting.
            category_penalty = 0.0
          Else

            Count = ReferenceTable.Bins(category)(v)
            totalcount = categorycounts(category)
            ' Example: bin count 10, peak 40, ratio 0.25; with exponent 5 the factor is 1 - 0.75^5
            ' = 0.763.
            ratio = Count / totalcount
            category_penalty = 1.0 - (1.0 - ratio) ^ _PenaltyExponent


          End If

          ' Blends toward 1 by the category weight: with weight 0.5 the 0.763 above becomes 0.5 +
          ' 0.5 * 0.763 = 0.881, and an unseen value becomes 0.5.
          category_penalty = (1.0 - PenaltyCategoryWeights(category).Weight) + PenaltyCategoryWeights(category).Weight * category_penalty
          penalty *= category_penalty

        Next

      End If

      ' Master blend of the product: weight 0.4 and product 0.5 gives 0.6 + 0.4 * 0.5 = 0.8.
      penalty = (1.0 - PenaltyMasterWeight) + PenaltyMasterWeight * penalty
      If penalty > 1.0 Then
        Count = 3
      End If

      ' Keyed by the hairpin object, so one hairpin listed twice in the input makes Add throw.
      newdict.Add(hairpin, penalty)

    Next

    Return newdict

  End Function


#Region "Nested Types"

  ''' <summary>
  ''' Category name to weight setting; the narrowing operators store it as one tab-separated line
  ''' per category inside a root element.
  ''' </summary>
  Public Class CategoryWeightSettingsCollection
    Inherits Dictionary(Of String, CategoryWeightSettings)

    Sub New()

      For Each key As String In Categories
        ' Every category is present from construction, which lets the parser and scorer index by
        ' name without checking.
        Add(key, New CategoryWeightSettings(key, False, 1))
      Next
    End Sub

    ''' <summary>
    ''' Each line is name, Use and Weight separated by tabs.
    ''' </summary>
    Public Overloads Shared Narrowing Operator CType(value As CategoryWeightSettingsCollection) As String
      Dim stream As New IO.StringWriter

      stream.WriteLine("<" & value.GetType().Name & ">")
      For Each key As String In value.Keys
        stream.WriteLine(key & vbTab & value(key).Use & vbTab & value(key).Weight)
      Next

      stream.WriteLine("</" & value.GetType().Name & ">")

      Return stream.ToString
    End Operator

    ''' <summary>
    ''' Starts from defaults, so categories absent from the text keep Use False and Weight 1.
    ''' </summary>
    Public Overloads Shared Narrowing Operator CType(value As String) As CategoryWeightSettingsCollection

      Dim newvalue As New CategoryWeightSettingsCollection
      Dim line As String
      Dim Values() As String

      Dim xdoc As New System.Xml.XmlDocument
      ' Stops the loader from resolving external resources.
      xdoc.XmlResolver = Nothing

      xdoc.Load(New IO.StringReader(value))

      Dim Valuestring As String
      ' The root's InnerText holds only the tab-separated lines, without the tags.
      Valuestring = xdoc.FirstChild.InnerText

      Dim stream As New IO.StringReader(Valuestring)

      Do While True
        line = stream.ReadLine()

        If IsNothing(line) Then Exit Do

        Values = Split(line, vbTab)

        ' Blank lines and anything without exactly three fields are ignored; a three-field line
        ' with a name not in Categories makes the indexer throw.
        If Values.Length = 3 Then
          newvalue(Values(0)).Use = CBool(Values(1))
          newvalue(Values(0)).Weight = CDbl(Values(2))
        End If
      Loop

      Return newvalue
    End Operator

  End Class

  ''' <summary>
  ''' Per-category switch and weight; Weight is the blend fraction used in CalculateScoreFactors,
  ''' meaningful from 0 to 1.
  ''' </summary>
  Public Class CategoryWeightSettings


    Sub New()

    End Sub
    ''' <summary>
    ''' Weight arrives as an Integer and is stored as a Double, so only whole weights can be given
    ''' here.
    ''' </summary>
    Sub New(Name As String, Use As Boolean, Weight As Integer)
      _Name = Name
      _Use = Use
      _Weight = Weight
    End Sub


    Private _Name As String
    Private _Use As Boolean
    Private _Weight As Double

    Public ReadOnly Property Name As String
      Get
        Return _Name
      End Get
    End Property
    Public Property Use As Boolean
      Get
        Return _Use
      End Get
      Set(value As Boolean)
        _Use = value
      End Set
    End Property
    Public Property Weight As Double
      Get
        Return _Weight
      End Get
      Set(value As Double)

        _Weight = value

      End Set
    End Property
    ''' <summary>
    ''' Percent view of Weight: 0.97 reads as "97", and setting "50" stores 0.5.
    ''' </summary>
    Public Property WeightString As String
      'Returns a string of the weight (ie 0.97 returns "97")
      Get
        Return CStr(_Weight * 100)
      End Get
      Set(value As String)
        ' Input that is not numeric or lies outside 0 to 100 leaves the weight unchanged.
        If IsNumeric(value) AndAlso 0 <= CDbl(value) AndAlso CDbl(value) <= 100 Then
          _Weight = CDbl(value) / 100
        End If
      End Set
    End Property


  End Class


  ''' <summary>
  ''' Reference statistics learned from a set of hairpins: per-category bins and mean data, plus the
  ''' limits used to measure them.
  ''' </summary>
  Public Class StemLoopStatisticsTable
    'Note, no outside routine will be intested in the max stemloop length of each category, that is only needed by the class


    Sub New()
      Initialize()
    End Sub
    Sub New(stemloops As IEnumerable(Of StemLoop), MaxStemLen As Integer, MinLoopSize As Integer)
      Initialize()
      CalculateStatistics(stemloops, MaxStemLen, MinLoopSize)
    End Sub

    ''' <summary>
    ''' Category to (floored value to number of reference hairpins with that value); a missing key
    ''' means no hairpin had that value.
    ''' </summary>
    Public Bins As New Dictionary(Of String, Dictionary(Of Integer, Integer))
    ''' <summary>
    ''' Mean, spread and range of each category's per-hairpin values across the reference set.
    ''' </summary>
    Public Statistics As New Dictionary(Of String, MeanData)

    ''' <summary>
    ''' Creates every category key once; Reset later clears contents but keeps the keys.
    ''' </summary>
    Private Sub Initialize()
      For Each key As String In Categories
        Statistics.Add(key, New MeanData)
        Bins.Add(key, New Dictionary(Of Integer, Integer))
      Next
    End Sub
    ''' <summary>
    ''' Zeroes the limits and count and empties every bin before a new training run.
    ''' </summary>
    Private Sub Reset()
      _MaxStemLen = 0
      _MinLoopSize = 0
      _StemLoopCount = 0

      For Each key As String In Categories
        Statistics(key) = New MeanData
        Bins(key).Clear()
      Next
    End Sub

    ''' <summary>
    ''' Defaults apply only until training or parsing sets them.
    ''' </summary>
    Private _MaxStemLen As Integer = 30
    Private _MinLoopSize As Integer = 10
    Private _StemLoopCount As Integer

    Public ReadOnly Property MaxStemLen As Integer
      Get
        Return _MaxStemLen
      End Get
    End Property
    Public ReadOnly Property MinLoopSize As Integer
      Get
        Return _MinLoopSize
      End Get
    End Property
    Public ReadOnly Property StemLoopCount As Integer
      Get
        Return _StemLoopCount
      End Get
    End Property

    ''' <summary>
    ''' Measures each hairpin exactly as GetStemLoopStatistics does, bins each floored value and
    ''' gathers per-category lists for the overall statistics.
    ''' </summary>
    Sub CalculateStatistics(stemloops As IEnumerable(Of StemLoop), MaxStemLen As Integer, MinLoopSize As Integer)

      'Initialize everything
      Reset()
      _MinLoopSize = MinLoopSize
      _MaxStemLen = MaxStemLen

      Dim values As New Dictionary(Of String, Double)
      Dim Datalist As New Dictionary(Of String, AverageStatisticsList)
      ' Collects one value per hairpin in each category for the final mean and deviation.
      Dim Datalist2 As New Dictionary(Of String, AverageStatisticsList)

      For Each item As String In Categories
        If item.Contains("_Aver") Then
          Datalist.Add(item, New AverageStatisticsList)
        Else
          values.Add(item, 0.0)
        End If
        Datalist2.Add(item, New AverageStatisticsList)
      Next


      Dim v As Double
      Dim bulges As List(Of StemRegion)
      Dim helices As List(Of StemRegion)


      For Each hairpin As StemLoop In stemloops
        _StemLoopCount += 1


        ' Changes each input hairpin before measuring; the same call is repeated below and applies
        ' the same setting again.
        If MinLoopSize > 0 Then hairpin.SetMinLoopSize(MinLoopSize, True)


        ' Per-hairpin lists and totals are emptied so earlier hairpins don't leak into this one.
        For Each item As String In Datalist.Keys
          Datalist(item).Clear()
        Next

        ' Iterates a snapshot of the keys so the loop can write to the dictionary.
        For Each item As String In values.Keys.ToArray
          values(item) = 0.0
        Next

        'Now lets calculate some statistics for each hairpin

        If MinLoopSize > 0 Then hairpin.SetMinLoopSize(MinLoopSize, True)

        bulges = hairpin.GetBulges(MaxStemLen)

        For Each bulge As StemRegion In bulges
          values("Bulges_Count") += 1
          values("Stem_UnPaired") += bulge.TotalLength

          Datalist("Bulges_AverAssym").Add(bulge.LengthDifference)
          Datalist("Bulges_AverSize").Add(bulge.TotalLength)
          Datalist("Bulges_AverSymSize").Add(2 * bulge.MaxLength)

          values("Bulges_TotalAssym") += bulge.LengthDifference
          values("Bulges_TotalSize") += bulge.TotalLength
          values("Bulges_TotalSymSize") += 2 * bulge.MaxLength

          values("Bulges_MaxAssym") = Math.Max(bulge.LengthDifference, values("Bulges_MaxAssym"))
          values("Bulges_MaxSize") = Math.Max(bulge.TotalLength, values("Bulges_MaxSize"))
          values("Bulges_MaxSymSize") = Math.Max(2 * bulge.MaxLength, values("Bulges_MaxSymSize"))
        Next

        helices = hairpin.GetHelices(MaxStemLen)

        For Each Helix As StemRegion In helices

          values("Helices_TotalAssym") += hairpin.LoopDistanceAssymmetry(Helix)
          values("Helices_MaxAssym") = Math.Max(values("Helices_MaxAssym"), hairpin.LoopDistanceAssymmetry(Helix))

          values("Stem_Paired") += Helix.TotalLength

        Next

        values("Helices_BaseAssym") = hairpin.LoopDistanceAssymmetry(helices(0))
        values("Loop_Size") = hairpin.LoopSize

        values("Stem_PercentPaired") = 100 * values("Stem_Paired") / (values("Stem_Paired") + values("Stem_UnPaired"))

        For Each item As String In Datalist.Keys
          Datalist(item).CalculateStatistics()
        Next


        ' Averaging categories take this hairpin's bulge mean, the rest the value built above.
        For Each item As String In Categories
          If item.Contains("_Aver") Then
            Datalist(item).CalculateStatistics()
            v = Datalist(item).Mean
          Else
            v = values(item)
          End If

          'Retain a mean data object to compute the overall mean and stdev
          Datalist2(item).Add(v)

          'bin the values
          v = Math.Floor(v)
          ' The first hairpin with a given floored value opens its bin at 1; later ones increment
          ' it.
          If Bins(item).ContainsKey(v) = False Then
            Bins(item).Add(v, 1)
          Else
            Bins(item)(v) += 1
          End If

        Next

      Next
      'Build the datatable from the meandatalist

      For Each item As String In Datalist2.Keys
        ' Summary statistics are taken once, after all hairpins are in.
        Datalist2(item).CalculateStatistics()
        Statistics(item) = New MeanData(Datalist2(item))
      Next

    End Sub


    ''' <summary>
    ''' Plain-text table: title line, tab-separated count and limits, a blank line, two header rows,
    ''' Mean/StDev/Min/Max rows, a blank line, then one row of per-category counts for each bin.
    ''' </summary>
    Public Overloads Shared Narrowing Operator CType(value As StemLoopStatisticsTable) As String
      Dim stream As New Text.StringBuilder

      stream.AppendLine("StemLoopStatisticsTable")

      stream.AppendLine("Stem Loops:" & vbTab & value.StemLoopCount)
      stream.AppendLine("MinLoopSize:" & vbTab & value.MinLoopSize)
      stream.AppendLine("MaxStemLen:" & vbTab & value.MaxStemLen)

      stream.AppendLine()

      ' Category names are split at "_" across two header rows, for example "Bulges" over "Count";
      ' the leading tab leaves column 0 for row labels.
      For Each item As String In value.Statistics.Keys
        stream.Append(vbTab & Split(item, "_")(0))
      Next
      stream.AppendLine()

      For Each item As String In value.Statistics.Keys
        stream.Append(vbTab)
        If item.Contains("_") Then stream.Append(Split(item, "_")(1))
      Next
      stream.AppendLine()

      stream.Append("Mean")
      For Each key As String In value.Statistics.Keys
        stream.Append(vbTab & value.Statistics(key).Mean)
      Next
      stream.AppendLine()

      stream.Append("StDev")
      For Each key As String In value.Statistics.Keys
        stream.Append(vbTab & value.Statistics(key).StDev)
      Next
      stream.AppendLine()

      stream.Append("Min")
      For Each key As String In value.Statistics.Keys
        stream.Append(vbTab & value.Statistics(key).Minimum)
      Next
      stream.AppendLine()

      stream.Append("Max")
      For Each key As String In value.Statistics.Keys
        stream.Append(vbTab & value.Statistics(key).Maximum)
      Next
      stream.AppendLine()
      stream.AppendLine()


      ' Only bins 0 to 100 are written, with 0 for absent bins; counts for values outside that
      ' range are not kept in the text.
      For i As Integer = 0 To 100
        stream.Append(i)

        For Each key As String In value.Bins.Keys
          stream.Append(vbTab)
          If value.Bins(key).ContainsKey(i) = True Then
            stream.Append(value.Bins(key)(i))
          Else
            stream.Append(0)
          End If

        Next
        stream.AppendLine()

      Next


      Return stream.ToString
    End Operator
    ''' <summary>
    ''' Returns Nothing if the title line is wrong or any category column is missing.
    ''' </summary>
    Public Overloads Shared Narrowing Operator CType(value As String) As StemLoopStatisticsTable

      Dim stream As New IO.StringReader(value)
      ' The title must be exactly the first line, so leading whitespace fails this check.
      If stream.ReadLine <> "StemLoopStatisticsTable" Then Return Nothing


      Dim newvalue As New StemLoopStatisticsTable

      ' Each metadata line is "label<tab>value"; only the value is read.
      newvalue._StemLoopCount = CInt(Split(stream.ReadLine, vbTab)(1))
      newvalue._MinLoopSize = CInt(Split(stream.ReadLine, vbTab)(1))
      newvalue._MaxStemLen = CInt(Split(stream.ReadLine, vbTab)(1))


      Dim line As String

      stream.ReadLine() ' First blank line


      Dim headers As New List(Of String)()
      Dim mysplit() As String = Split(stream.ReadLine, vbTab)


      For i As Integer = 0 To mysplit.Length - 1
        headers.Add(mysplit(i))
      Next
      mysplit = Split(stream.ReadLine, vbTab)
      For i As Integer = 0 To mysplit.Length - 1
        ' Rejoins the two header rows by column: "Bulges" and "Count" become "Bulges_Count", and
        ' the empty label column stays "".
        If mysplit(i) <> "" Then headers(i) &= "_" & mysplit(i)
      Next

      Dim catpos As New Dictionary(Of String, Integer)


      For Each item As String In Categories
        ' Columns are located by name, so their order in the text may differ from Categories.
        If headers.Contains(item) = False Then
          Return Nothing
        Else
          catpos.Add(item, headers.IndexOf(item))
          ' Every category's count is taken to be the number of reference hairpins.
          newvalue.Statistics(item).Count = newvalue._StemLoopCount
        End If
      Next

      Dim Values() As String

      Dim bincount As Integer
      Dim binvalue As Integer

      ' Data rows share the header column positions because the label sits in column 0.
      Values = Split(stream.ReadLine, vbTab)
      For Each item As String In Categories
        newvalue.Statistics(item).Mean = CDbl(Values(catpos(item)))
      Next

      Values = Split(stream.ReadLine, vbTab)
      For Each item As String In Categories
        newvalue.Statistics(item).StDev = CDbl(Values(catpos(item)))
      Next

      Values = Split(stream.ReadLine, vbTab)
      For Each item As String In Categories
        newvalue.Statistics(item).Minimum = CDbl(Values(catpos(item)))
      Next


      Values = Split(stream.ReadLine, vbTab)
      For Each item As String In Categories
        newvalue.Statistics(item).Maximum = CDbl(Values(catpos(item)))
      Next

      'carriage return on the line
      stream.ReadLine()

      ' Reads bin rows until the text ends; the first field is the floored value.
      Do While True
        line = stream.ReadLine

        If IsNothing(line) Then Exit Do

        Values = Split(line, vbTab)
        binvalue = CInt(Values(0))

        For Each item As String In Categories
          bincount = CInt(Values(catpos(item)))
          ' Zero counts are not stored, so they stay absent and score as unseen values, matching
          ' the trained table.
          If bincount <> 0 Then
            newvalue.Bins(item).Add(binvalue, bincount)
          End If
        Next
      Loop

      Return newvalue
    End Operator


  End Class

#End Region

End Class
