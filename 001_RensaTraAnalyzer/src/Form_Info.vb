''' <summary>
''' Shows a block of text, such as the help file or a file's numbers, in TextBox_Info. The user may
''' type there too, and OK closes the form with DialogResult.OK.
''' </summary>
Public Class Form_Info

End Class
