''' <summary>
''' Contract for an object that is notified of a status passed as a string.
''' </summary>
Public Interface R_IEnableGroup
    Sub NotifyStatus(ByVal pcStatus As String)
End Interface
