''' <summary>
''' Stores the header fields, comments, references and features of a GenBank record on top of
''' NucFile. Each Add method grows its array by one and stores either a new empty item or a shallow
''' copy of the item passed in. It then returns the stored item so the caller can fill it in. Each
''' feature reaches its sequence and the FeatNameType naming rule through ParentFile, which
''' AddFeature sets.
''' </summary>
Public Class GenBankFile
	Inherits NucFile

#Region "Variables etc."
	Public LocusName As String
	Public GBDate As String
	Public Definition As String
	Public Accession As String
	Public Keywords As String
	Public Version As String
	Public Source As String
	Public Organism As String
	Public Comments() As String
	Public References() As GenBankReference
	Public FeatNameType As String
	Public SeqType As String
	Public Conformation As String
	Public Features() As GenBankFeature
#End Region

	''' <summary>
	''' Anything other than exactly "DNA" or "RNA", including Nothing, maps to 2.
	''' </summary>
	Public Function SeqTypeNum() As Integer
		If Me.SeqType = "DNA" Then
			Return 0
		ElseIf Me.SeqType = "RNA" Then
			Return 1
		Else
			Return 2
		End If
	End Function

	''' <summary>
	''' Only "linear" and "circular" are tested; any other value returns the Integer default 0, the
	''' same as linear.
	''' </summary>
	Public Function ConfNum() As Integer
		If Me.Conformation = "linear" Then
			Return 0
		ElseIf Me.Conformation = "circular" Then
			Return 1
		End If
	End Function

	Public Function AddComment(Optional AddComm As String = "")
		If IsNothing(Comments) Then
			ReDim Comments(0)
		Else
			ReDim Preserve Comments(UBound(Comments) + 1)
		End If
		' With the default argument the new slot gets an empty string; only an explicit Nothing
		' leaves the slot Nothing.
		If Not IsNothing(AddComm) Then
			Comments(UBound(Comments)) = AddComm
		End If
		Return Comments(UBound(Comments))
	End Function

	Public Function AddReference(Optional AddRef As GenBankReference = Nothing)
		If IsNothing(References) Then
			ReDim References(0)
		Else
			ReDim Preserve References(UBound(References) + 1)
		End If
		If Not IsNothing(AddRef) Then
			' MemberwiseClone copies the fields, so later changes to the stored reference do not
			' reach the caller's object.
			References(UBound(References)) = CType(AddRef.Clone(), GenBankReference)
		Else
			Dim TmpRef As New GenBankReference()
			References(UBound(References)) = TmpRef
		End If
		Return References(UBound(References))
	End Function
	Public Function AddFeature(Optional AddFeat As GenBankFeature = Nothing)
		If IsNothing(Features) Then
			ReDim Features(0)
		Else
			ReDim Preserve Features(UBound(Features) + 1)
		End If
		Features(UBound(Features)) = New GenBankFeature()
		If Not IsNothing(AddFeat) Then
			Features(UBound(Features)) = CType(AddFeat.Clone(), GenBankFeature)
		End If
		' Set after cloning, so a feature copied from another file is repointed to this one. Its
		' Segments and Properties arrays stay shared with the source, because the clone is
		' shallow.
		Features(UBound(Features)).ParentFile = Me
		Return Features(UBound(Features))
	End Function

	Public Class GenBankReference
		Public Name As String
		Public Authors As String
		Public Title As String
		Public Journal As String
		Public Medline As String
		Public PubMed As String

		Public Function Clone()
			Return Me.MemberwiseClone()
		End Function
	End Class

	Public Class GenBankFeature

#Region "Variables etc."
		Public ParentFile As GenBankFile
		Public Type As String
		Public LocStr As String
		Public Segments() As GBFeat_Segment
		Public RelSegments() As GBFeat_Segment
		Public Orientation As Byte
		Public Properties() As GBFeat_Property
#End Region

		''' <summary>
		''' Both ends assume Segments holds at least one item, in ascending order. With segments
		''' 10..20 and 30..40, the feature spans 10..40 and Size is 31.
		''' </summary>
		Public Function StartPos()
			Return Segments(0).StartPos
		End Function

		Public Function EndPos()
			Return Segments(UBound(Segments)).EndPos
		End Function

		Public Function Size()
			Return Me.EndPos() - Me.StartPos() + 1
		End Function

		Public Function Get_Sequence()
			If Me.Orientation = 0 Then
				' Mid is 1-based and takes the whole span, including the gaps between segments. A
				' nonzero Orientation returns RevCompSeq of that text instead.
				Return Mid(Me.ParentFile.Sequence, Me.StartPos(), Me.Size())
			Else
				Return RevCompSeq(Mid(Me.ParentFile.Sequence, Me.StartPos(), Me.Size()))
			End If
		End Function

		Public Function Get_RelSegments()
			Dim TmpSegs(UBound(Segments)) As GBFeat_Segment
			For a = 0 To UBound(Segments)
				TmpSegs(a) = New GBFeat_Segment()
				If Me.Orientation = 0 Then
					TmpSegs(a).StartPos = Segments(a).StartPos - Me.StartPos() + 1
					TmpSegs(a).EndPos = Segments(a).EndPos - Me.StartPos() + 1
				Else
					' For nonzero Orientation, positions are counted back from EndPos and the
					' segment order flips. Segments 10..20 and 30..40 become 1..11 and 21..31.
					TmpSegs(a).StartPos = Me.EndPos() - Segments(UBound(Segments) - a).EndPos + 1
					TmpSegs(a).EndPos = Me.EndPos() - Segments(UBound(Segments) - a).StartPos + 1
				End If
			Next
			' The result is only returned; the RelSegments field is not updated.
			Return TmpSegs
		End Function

		Public Function IDType() As String
			Dim TmpProp = Me.IDProperty()
			If Not IsNothing(TmpProp) AndAlso TmpProp.Type <> "" Then
				Return TmpProp.Type
			Else
				Return "No Data"
			End If
		End Function

		Public Function IDName() As String
			Dim TmpProp = Me.IDProperty()
			If Not IsNothing(TmpProp) AndAlso TmpProp.Text <> "" Then
				Return TmpProp.Text
			Else
				Return "No Data"
			End If
		End Function

		Public Function IDProperty() As GBFeat_Property
			If Not IsNothing(Me.Properties) Then
				' ParentFile must be set. When the file has a FeatNameType, the first property of
				' that type wins. Otherwise, or if no type matches, the first property with
				' non-empty Text is used, and Nothing comes back if none has text.
				If Me.ParentFile.FeatNameType <> "" Then
					For Each i As GBFeat_Property In Properties
						If i.Type = Me.ParentFile.FeatNameType Then Return i
					Next
				End If
				For Each i As GBFeat_Property In Properties
					If i.Text <> "" Then Return i
				Next
			Else
				Return Nothing
			End If
		End Function

		Public Function AddSegment(Optional AddSeg As GBFeat_Segment = Nothing)
			If IsNothing(Me.Segments) Then
				ReDim Me.Segments(0)
			Else
				ReDim Preserve Me.Segments(UBound(Me.Segments) + 1)
			End If
			Me.Segments(UBound(Me.Segments)) = New GBFeat_Segment()
			If Not IsNothing(AddSeg) Then
				Me.Segments(UBound(Me.Segments)) = CType(AddSeg.Clone(), GBFeat_Segment)
			End If
			Return Me.Segments(UBound(Me.Segments))
		End Function

		Public Function AddProperty(Optional AddProp As GBFeat_Property = Nothing)
			If IsNothing(Me.Properties) Then
				ReDim Me.Properties(0)
			Else
				ReDim Preserve Me.Properties(UBound(Me.Properties) + 1)
			End If
			Me.Properties(UBound(Me.Properties)) = New GBFeat_Property()
			If Not IsNothing(AddProp) Then
				Me.Properties(UBound(Me.Properties)) = CType(AddProp.Clone(), GBFeat_Property)
			End If
			Return Me.Properties(UBound(Me.Properties))
		End Function

		Public Function Clone()
			Return Me.MemberwiseClone()
		End Function

		Public Class GBFeat_Property
			Public Type As String
			Public Text As String
			Public Function Clone()
				Return Me.MemberwiseClone()
			End Function
		End Class

		Public Class GBFeat_Segment
			Public StartPos As Integer
			Public EndPos As Integer
			Public Function Clone()
				Return Me.MemberwiseClone()
			End Function
		End Class

	End Class

End Class
