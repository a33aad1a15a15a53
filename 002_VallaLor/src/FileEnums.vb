''' <summary>
''' Holds one enum listing three file types, numbered 0 to 2 in declaration order.
''' </summary>
Module FileEnums
    Enum FileType
        Nucleotide
        FASTA
        GenBank
    End Enum
End Module
