''' <summary>
''' Holds orientation and conformation enums; unlike HPOrient, this Orientation includes Both.
''' </summary>
Public Class HPFile
    Enum Orientation
        Direct
        Reverse
        Both
    End Enum

    Enum Conformation
        Linear
        Circular
    End Enum
End Class
