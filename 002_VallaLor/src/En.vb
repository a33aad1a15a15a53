''' <summary>
''' Groups the program's enumerations by context in nested classes for regions, molecules, files and
''' hairpin features, plus a top-level relative-position enum, so each value is qualified by its
''' owner, such as En.Molecule.Orientation, which Mod_GenBankFile uses for a feature's strand.
''' Several classes declare their own Orientation enum with different members; only the Region and
''' top-level ones include Both.
''' </summary>
Public Class En

    Public Class Region
        Enum Orientation
            Direct
            Reverse
            Both
            Unknown
        End Enum
    End Class

    Public Class Molecule
        Enum Conformation
            Linear
            Circular
        End Enum

        Enum Type
            DNA
            RNA
            Protein
        End Enum

        Enum Orientation
            Direct
            Reverse
        End Enum
    End Class

    Public Class File
        Enum Type
            Nucleotide
            FASTA
            GenBank
        End Enum
    End Class

    Public Class Hairpin
        'Properties of Hairpin features
        Enum Properties
            Number
            Name
            Orientation
            Score
            Size
            StartPos
            EndPos
            WinCountAbs
            WinCountRel
            ApexPosAbs
            ApexPosRel
            ApexSize
            SubCount
            RepCount
            MirCount
            IsMaster
            IsSub
            IsRep
        End Enum

        ''' <summary>
        ''' Explicit values 0 to 3 match HP.HPClass, so the numbers are the same in both enums.
        ''' </summary>
        Enum HPClass
            MM = 0
            MS = 1
            RM = 2
            RS = 3
        End Enum

        Enum Orientation
            Direct
            Reverse
        End Enum

        ''' <summary>
        ''' Values 0 to 6 match HP.Region member for member.
        ''' </summary>
        Enum SubRegion
            Complete = 0
            Stem = 1
            LeftArm = 2
            RightArm = 3
            TLoop = 4
            Mir_5p = 5
            Mir_3p = 6
        End Enum
    End Class

    'Specifies the relative Position between two elements - read as 
    'FirstElement.Relative Position.SecondElement
    Enum Orientation
        Direct
        Reverse
        Both
    End Enum


End Class
