''' <summary>
''' Lists four selectable program modes, valued 0 to 3 in declaration order.
''' </summary>
Public Enum RNAFoldModule
    RNAFold
    RNAeval
    RNAsubopt
    RNAplot
End Enum
