''' <summary>
''' Rounding direction passed to Set_Rounding: Up, Down or UpDown.
''' </summary>
Public Enum R_eRoundingMethod
    Up
    Down
    UpDown
End Enum
