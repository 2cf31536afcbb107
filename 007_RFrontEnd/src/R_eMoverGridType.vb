''' <summary>
''' Enumeration untuk menunjukkan mode mover.
''' </summary>
Public Enum R_eMoverGridType
    ''' <summary>
    ''' Explicit values keep the numbers stable if members are reordered.
    ''' </summary>
    OneByOne = 0
    Whole = 1
End Enum
