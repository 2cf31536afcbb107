''' <summary>
''' Find display modes NoDisplay, ViewOnly and Normal, numbered 0 to 2.
''' </summary>
Public Enum R_eFindModel
    NoDisplay
    ViewOnly
    Normal
End Enum
