''' <summary>
''' Report output targets Print, View, Pdf and Crystal, numbered 0 to 3.
''' </summary>
Public Enum R_eCrystalOutputOption
    Print
    View
    Pdf
    Crystal
End Enum
