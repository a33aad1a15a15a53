''' <summary>
''' Holds enum A, whose Feat2 is set to Feat1, so both members share the value 0.
''' </summary>
Module Mod_HairpinEnums
    Enum A
        Feat1
        Feat2 = Feat1
    End Enum
End Module
