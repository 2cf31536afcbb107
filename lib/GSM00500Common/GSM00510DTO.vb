''' <summary>
''' A member of a department (GSM_DEPT_USER) with the user's name.
''' </summary>
Public Class GSM00510DTO
    Public Property CPROPERTY_ID As String
    Public Property cDeptCode As String
    Public Property cUserId As String
    Public Property cUserName As String
    Public Property cCreateBy As String
    Public Property dCreateDate As DateTime
End Class
