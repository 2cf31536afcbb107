''' <summary>
''' Service client kind: RegularService (0) or StreamingService (1).
''' </summary>
Public Enum e_ServiceClientType
    RegularService = 0
    StreamingService = 1
End Enum
