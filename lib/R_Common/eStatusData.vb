''' <summary>
''' The LFINISH value of an upload's status row: 0 while it runs, 1 when it completed, 9 when it
''' completed with errors.
''' </summary>
Public Enum eStatusData
    Uploaded = 0
    Completed = 1
    CompletedWithError = 9
End Enum
