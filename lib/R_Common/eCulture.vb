''' <summary>
''' The languages a program can run in (texts, formats and report locale).
''' </summary>
Public Enum eCulture
    English
    Indonesia
    Japan
End Enum
