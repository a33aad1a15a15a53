''' <summary>
''' Holds two three-value enums; each explicit 2 equals the value implicit numbering would give
''' anyway.
''' </summary>
Module MoleculeEnums
    Enum Conformation
        Linear
        Circular
        Unknown = 2
    End Enum
    Enum Orientation
        Direct
        Reverse
        Both = 2
    End Enum
End Module
