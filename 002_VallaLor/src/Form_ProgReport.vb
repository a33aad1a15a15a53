''' <summary>
''' Declares an empty class with no members, fields or event handlers.
''' </summary>
Public Class Form_ProgReport
End Class
