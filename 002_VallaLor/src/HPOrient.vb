''' <summary>
''' Declares a two-valued orientation enum holding only Direct and Reverse.
''' </summary>
Public Class HPOrient
    Enum Orientation
        Direct
        Reverse
    End Enum
End Class
