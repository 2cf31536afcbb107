''' <summary>
''' Report modes: NormalMode (0) or DisplayMode (1).
''' </summary>
Public Enum R_eReportMode
    NormalMode
    DisplayMode
End Enum
