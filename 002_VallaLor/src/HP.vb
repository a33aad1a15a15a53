''' <summary>
''' Declares hairpin enums that repeat En.Hairpin's Orientation, HPClass and SubRegion, with the
''' same explicit numbers for class and region.
''' </summary>
Public Class HP
    Enum Orientation
        Direct
        Reverse
    End Enum

    Enum HPClass
        MM = 0
        MS = 1
        RM = 2
        RS = 3
    End Enum

    Enum Region
        Complete = 0
        Stem = 1
        LeftArm = 2
        RightArm = 3
        TLoop = 4
        Mir_5p = 5
        Mir_3p = 6
    End Enum

End Class
