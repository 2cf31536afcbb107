''' <summary>
''' A code and description of a combo (e.g. a property), or a user id of a member upload.
''' </summary>
Public Class GSM00500CommonDTO
    Public Property CCODE As String
    Public Property CDESC As String
    Public Property cUserId As String
End Class
