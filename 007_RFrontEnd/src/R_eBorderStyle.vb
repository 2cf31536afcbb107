''' <summary>
''' Two border styles: None (0) or Solid (1).
''' </summary>
Public Enum R_eBorderStyle
    None
    Solid
End Enum
