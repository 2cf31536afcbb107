''' <summary>
''' Tree view kinds: Navigator (0) or Original (1).
''' </summary>
Public Enum R_eTreeViewType
    Navigator = 0
    Original
End Enum
