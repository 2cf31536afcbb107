''' <summary>
''' How an uploaded process ended, as the client reports it: Synchronous when it completed,
''' Asynchronous when it completed with error rows to be read afterwards.
''' </summary>
Public Enum eProcessResultMode
    Synchronous
    Asynchronous
End Enum
