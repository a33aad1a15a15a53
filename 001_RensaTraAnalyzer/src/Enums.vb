''' <summary>
''' Declares four enumerations, each numbering its members upward from zero.
''' </summary>
Public Enum Conformation
    Linear = 0
    Circular = 1
End Enum

Public Enum Orientation
    Direct = 0
    Reverse = 1
End Enum

Public Enum Status
    NewJob = 0
    Done = 1
    Aborted = 2
End Enum

''' <summary>
''' Brackets allow the keyword Type as the enum name.
''' </summary>
Public Enum [Type]
    DNA = 0
    RNA = 1
    Protein = 2
End Enum
