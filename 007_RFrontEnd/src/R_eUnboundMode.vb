''' <summary>
''' Four unbound modes, Top, Up, Down and Bottom, numbered 0 to 3.
''' </summary>
Public Enum R_eUnboundMode
    Top
    Up
    Down
    Bottom
End Enum
