''' <summary>
''' Declares a three-valued type enum: m5p, m3p and unknown.
''' </summary>
Public Class MR
    Enum Type
        m5p
        m3p
        unknown
    End Enum
End Class
