''' <summary>
''' A nucleotide file that carries one extra field, its header line.
''' </summary>
Public Class FASTAFile
	Inherits NucFile
	Public HeaderLine As String
End Class
