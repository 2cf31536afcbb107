''' <summary>
''' Selects a department (cDeptCode) and, for copying members, the department to copy from.
''' </summary>
Public Class GSM00511DTO
    Public Property CPROPERTY_ID As String
    Public Property cDeptCode As String
    Public Property cFromDeptCode As String
End Class
