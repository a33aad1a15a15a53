''' <summary>
''' Finds hairpins in a bracket string. It starts at each outermost '(' and walks inward along
''' stacked pairs to an apex. It returns a 7-row Object table with one column per hairpin: start,
''' end, apex open, apex close, number, parents and internal hairpins. When an apex encloses several
''' separate pairs, the function calls itself on the apex interior and appends those columns after
''' the enclosing hairpin. Only the outer call, with ParentNum 0, fills the parent and internal
''' rows, by comparing the spans of every pair of columns.
''' </summary>
Module Mod_AnalyzeStructure

	Public Function FindHairpins(FoldStr As String, Optional ParentNum As Integer = 0, Optional Startpos As Integer = Nothing, Optional Endpos As Integer = Nothing, Optional SortByStartpos As Boolean = False)

		' A zero start or end means the whole string, from 1 to its length.
		If IsNothing(Startpos) OrElse Startpos = Nothing OrElse IsNothing(Endpos) OrElse Endpos = Nothing Then
			Dim Offset = 0
			Startpos = 1
			Endpos = Len(FoldStr)
		Else
			Dim Offset = Startpos - 1
		End If

' SEARCH INTERNAL HPs

		Dim HPCounter = 0
		Dim ActPos As Object
		Dim Hairpins(,) As Object
		ActPos = Startpos
		Do
			Dim TmpClosePos As Integer = InStr(ActPos, FoldStr, "(")
			If TmpClosePos = Nothing Then Exit Do
			Dim TmpOpenPos As Integer = FindPartner(TmpClosePos, FoldStr)
			' A zero partner position, or one past Endpos, ends the scan.
			If TmpOpenPos = Nothing Or TmpOpenPos > Endpos Then Exit Do
			HPCounter = HPCounter + 1
			Dim TmpNotNested As Boolean
			Dim HPStart As Object = TmpClosePos
			Dim HPEnd As Object = TmpOpenPos
			Dim ApexOpen As Object
			Dim ApexClose As Object
			' The pair steps inward only while the next '(' pairs with the last ')' before the
			' current closer. For example, '((..))' steps from 1..6 to 2..5 when FindPartner pairs
			' 2 with 5. Any mismatch stops the walk and marks the apex as enclosing separate
			' branches.
			Do
				Dim TmpClosePos2 As Object = InStr(TmpClosePos + 1, FoldStr, "(")	' UP - Search for another open-bracket
				If TmpClosePos2 <> 0 AndAlso TmpClosePos2 <= HPEnd AndAlso TmpClosePos2 <= Endpos Then        ' it found another '(' inside our HP and is within limits set by Endpos
					Dim TmpOpenPos2 As Object = InStrRev(FoldStr, ")", TmpOpenPos - 1)
					Dim TmpClosePos3 As Object = FindPartner(TmpClosePos2, FoldStr)	' find its partner ')'
					If TmpClosePos3 <> TmpOpenPos2 Then	' if the last ")" found is NOT found by backward search, the HP is not nested
						ApexOpen = TmpClosePos
						ApexClose = TmpOpenPos
						TmpNotNested = True
						Exit Do
					Else ' the structure should be nested
						TmpClosePos = TmpClosePos2
						TmpOpenPos = TmpClosePos3
					End If
				Else ' no internal '(' found
					ApexOpen = TmpClosePos
					ApexClose = TmpOpenPos
					TmpNotNested = False
					Exit Do
				End If
			Loop
			If IsNothing(Hairpins) Then
				ReDim Hairpins(6, 0)
			Else
				ReDim Preserve Hairpins(6, HPCounter - 1)
			End If
			' Numbers continue from ParentNum, so in the outer call Num equals the column index
			' plus one, the form the parent and internal lists use.
			Dim ThisHP As Integer = HPCounter + ParentNum
			Hairpins(0, HPCounter - 1) = HPStart
			Hairpins(1, HPCounter - 1) = HPEnd
			Hairpins(2, HPCounter - 1) = ApexOpen
			Hairpins(3, HPCounter - 1) = ApexClose
			Hairpins(4, HPCounter - 1) = ThisHP
			If TmpNotNested Then
				' The apex interior is searched with ThisHP as the numbering base, and its
				' hairpins become the next columns.
				Dim TmpHPs = FindHairpins(FoldStr, ThisHP, ApexOpen + 1, ApexClose - 1, SortByStartpos)
				If Not IsNothing(TmpHPs) Then
					Dim TmpUBound As Integer = UBound(TmpHPs, 2) + 1
					For a = 0 To UBound(TmpHPs, 2)
						HPCounter = HPCounter + 1
						ReDim Preserve Hairpins(6, HPCounter - 1)
						Hairpins(0, HPCounter - 1) = TmpHPs(0, a)
						Hairpins(1, HPCounter - 1) = TmpHPs(1, a)
						Hairpins(2, HPCounter - 1) = TmpHPs(2, a)
						Hairpins(3, HPCounter - 1) = TmpHPs(3, a)
						Hairpins(4, HPCounter - 1) = TmpHPs(4, a)
						Hairpins(6, HPCounter - 1) = TmpHPs(6, a)
					Next
				End If
			End If
			' Scanning resumes after this hairpin's closing position, so its interior is searched
			' only by the recursive call.
			ActPos = HPEnd + 1
		Loop

	' NOW TAKES CARE OF PARENT STUFF

		If IsNothing(ParentNum) OrElse ParentNum = Nothing Then
			If Not IsNothing(Hairpins) Then
				For a = 0 To UBound(Hairpins, 2)
					Dim Children() As Integer = Nothing
					Dim Parents() As Integer = Nothing
					' Every enclosing hairpin counts as a parent, not just the nearest one. For
					' spans 1..20, 3..8 and 10..18, column 2 gets parent 1, and column 1 gets
					' internal hairpins 2 and 3.
					For b = 0 To UBound(Hairpins, 2)
						If a = b Then
						ElseIf Hairpins(0, a) >= Hairpins(0, b) AndAlso Hairpins(1, a) <= Hairpins(1, b) Then
							If IsNothing(Parents) Then
								ReDim Parents(0)
							Else
								ReDim Preserve Parents(UBound(Parents) + 1)
							End If
							Parents(UBound(Parents)) = b + 1
						ElseIf Hairpins(0, a) <= Hairpins(0, b) AndAlso Hairpins(1, a) >= Hairpins(1, b) Then
							If IsNothing(Children) Then
								ReDim Children(0)
							Else
								ReDim Preserve Children(UBound(Children) + 1)
							End If
							Children(UBound(Children)) = b + 1
						End If
					Next b
					' Either list stays Nothing when a hairpin has no parent or no internal
					' hairpin.
					Hairpins(5, a) = Parents
					Hairpins(6, a) = Children
				Next
			End If
		End If
		Return Hairpins
	End Function

End Module
