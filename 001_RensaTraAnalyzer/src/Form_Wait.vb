''' <summary>
''' Form class that declares no members or behavior of its own.
''' </summary>
Public Class Form_Wait

End Class
