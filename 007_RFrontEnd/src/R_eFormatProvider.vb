''' <summary>
''' Document formats: Docx (0) or Html (1).
''' </summary>
Public Enum R_eFormatProvider
    Docx
    Html
End Enum
