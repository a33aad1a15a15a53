Imports System.IO

Public Class NucFile
    Public Sequence As String
    Public FilePath As String

#Region "Getter"
    Function SeqSize() As Integer
        SeqSize = Len(Sequence)
    End Function

    ''' <summary>
    ''' Only whether U and T appear matters, ignoring case. A sequence that holds both letters, or
    ''' neither, gives 2.
    ''' </summary>
    Public Overridable Function CheckSeqType()      ' automatically returns nucleotide type (1 for RNA, 0 for DNA, 2 for unknown), used for settings the best sequence type automatically
        If InStr(UCase(Sequence), "U") > 0 And InStr(UCase(Sequence), "T") = 0 Then Return 1
        If InStr(UCase(Sequence), "T") > 0 And InStr(UCase(Sequence), "U") = 0 Then Return 0
        Return 2
    End Function

    Public Function FileName() As String        ' - get shortname for dialogues -
        FileName = System.IO.Path.GetFileName(FilePath)
    End Function

#End Region

End Class
