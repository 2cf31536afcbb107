''' <summary>
''' Mover change kind: Insert (0) or Remove (1).
''' </summary>
Public Enum R_eMoverStatus
    Insert
    Remove
End Enum
