Public Class RensaTraHairpin
    Inherits Hairpin

    Public RensaTraFile As RensaTraFile
    Public Number As Integer                'Hairpin number in file
    Public Orientation As HP.Orientation
    Public HPClass As String
    Public ParentHP As RensaTraHairpin
    Public RepHPs As RensaTraHairpin
    Public SubHPs As RensaTraHairpin

    Public StartPos As Integer              'Start position of hairpin
    Public RefScore As Single               'Reference score of top hairpin stem taken from RNAFold values
    Public BasScore As Integer              'Base score of top hairpin stem, expressed in percent
    Public ScoreFiltPass As Boolean = True  'Score filter pass

    Public Sub New(ByVal OS As String, ByVal OFS As String)
        MyBase.New(OS, OFS)
    End Sub

    Public Overrides Property Sequence() As String
        Get
            Dim TempSeq As Object

            'Retrieve region of target sequence encompassing the HP
            If (EndPos(True) >= Me.StartPos) Then
                TempSeq = Mid(RensaTraFile.Sequence, Me.StartPos, Me.Size)
            Else
                'In the case part of the HP seq crosses the junction of circular sequence
                TempSeq = Mid(RensaTraFile.Sequence, StartPos, RensaTraFile.SequenceSize - StartPos + 1)
                TempSeq &= Mid(RensaTraFile.Sequence, 1, EndPos(True))

                If Len(TempSeq) <> Me.Size Then MsgBox("Error retrieving hairpin sequence")
            End If

            ' The two junction pieces are joined in forward order before the reverse complement is
            ' taken.
            If Me.Orientation = HP.Orientation.Reverse Then TempSeq = Mod_NucOps.RevCompSeq(TempSeq)
            If RensaTraFile.RNASeq Then TempSeq = Mod_NucOps.DNAtoRNA(TempSeq)
            Return TempSeq
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    ''' <summary>
    ''' e.g. StartPos 990, Size 30 and SequenceSize 1000 give 1019, which wraps to 19 only when
    ''' CorrectCircular is set and Conformation is 1.
    ''' </summary>
    Public Function EndPos(Optional ByVal CorrectCircular As Boolean = True) As Integer
        Dim TempEnd As Integer = StartPos + Size - 1

        'Wrap around the junction of a circular sequence
        If CorrectCircular AndAlso RensaTraFile.Properties.Conformation = 1 AndAlso TempEnd > RensaTraFile.SequenceSize Then
            TempEnd -= RensaTraFile.SequenceSize
        End If

        Return TempEnd
    End Function

    ''' <summary>
    ''' Adds the 1-based apex offset to StartPos. The result is not wrapped, so on a circular
    ''' sequence it can exceed SequenceSize.
    ''' </summary>
    Public Function ApexPos_Abs() As Single
        Return StartPos + ApexPos() - 1
    End Function

    Public Function ApexPosInt_Abs() As Single
        Return StartPos + ApexPosInt() - 1
    End Function

End Class
