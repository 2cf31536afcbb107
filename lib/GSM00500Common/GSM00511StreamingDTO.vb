''' <summary>
''' A user of the member pick list (lExist: already a member; lSelected: ticked), or a department to copy from.
''' </summary>
Public Class GSM00511StreamingDTO
    Public Property lSelected As Boolean
    Public Property lExist As Boolean
    Public Property cUserId As String
    Public Property cUserName As String
    Public Property cPosition As String
    Public Property cDeptCode As String
    Public Property cDeptName As String
End Class
