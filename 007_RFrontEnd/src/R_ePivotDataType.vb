''' <summary>
''' Pivot data types, each carrying a display string through R_StringValue.
''' </summary>
Public Enum R_ePivotDataType
    <R_StringValue("Text")> TEXT
    <R_StringValue("Number")> NUMBER
    <R_StringValue("String")> [STRING]
End Enum
