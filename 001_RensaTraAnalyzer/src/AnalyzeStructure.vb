''' <summary>
''' Holds a named fold string made of '(' and ')' characters, along with its sequence. AnalyzeMe
''' turns the column table that FindHairpins returns for that string into an array of StructHairpin
''' objects. Hairpins stays Nothing until AnalyzeMe runs. Each hairpin's ParentHPs and InternalHPs
''' hold the Num values of other hairpins in that array, and Num is the array index plus one.
''' </summary>
Public Class AnalyzeStructure

	Friend Sequence_Val As String

	Public Property Name As String
	Public Property FoldString As String
	Public Property Sequence As String
		Get
			Return Sequence_Val
		End Get
		Set(value As String)
			Sequence_Val = value
		End Set
	End Property
	Public Property Hairpins As StructHairpin()

	Public Function Size()
		Return Len(Me.FoldString)
	End Function

	Public Function AnalyzeMe()
		Dim Hairpins As Object = Mod_AnalyzeStructure.FindHairpins(Me.FoldString)
		' Cleared first so that a repeated call rebuilds the array rather than keeping the
		' previous result.
		Me.Hairpins = Nothing
		If Not IsNothing(Hairpins) Then
			For a = 0 To UBound(Hairpins, 2)
				Dim TmpHairpin As New StructHairpin()
				TmpHairpin.StartPos = Hairpins(0, a)
				TmpHairpin.EndPos = Hairpins(1, a)
				TmpHairpin.ApexOpenPos = Hairpins(2, a)
				TmpHairpin.ApexClosePos = Hairpins(3, a)
				TmpHairpin.Num = Hairpins(4, a)
				TmpHairpin.ParentHPs = Hairpins(5, a)
				TmpHairpin.InternalHPs = Hairpins(6, a)
				If IsNothing(Me.Hairpins) Then
					Dim HPTemp(0) As StructHairpin
					Me.Hairpins = HPTemp
				Else
					Dim HPTemp = Me.Hairpins
					' The array grows by one element per column, so index a always matches column
					' a of the table.
					ReDim Preserve HPTemp(a)
					Me.Hairpins = HPTemp
				End If
				Me.Hairpins(a) = TmpHairpin
			Next
		End If
	End Function

	Public Class StructHairpin
		Public Property Num As Integer
		Public Property StartPos As Integer
		Public Property EndPos As Integer
		Public Property ApexOpenPos As Integer
		Public Property ApexClosePos As Integer
		Public Property InternalHPs As Integer()
		Public Property ParentHPs As Integer()

		Public Function Size()
			' The span is inclusive: StartPos 5 and EndPos 12 give a size of 8.
			Return Me.EndPos - Me.StartPos + 1
		End Function

	End Class

End Class
