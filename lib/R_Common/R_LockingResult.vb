''' <summary>
''' What R_LockingClient returns: success, or the errors of a refused or failed call.
''' </summary>
Public Class R_LockingResult
    Public Property IsSuccess As Boolean
    Public Property Exception As R_Exception
End Class
