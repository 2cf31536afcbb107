''' <summary>
''' A row of the member screen's lists: a department (with parent and node text) or a member / user.
''' </summary>
Public Class GSM00510StreamingDTO
    Public Property CPROPERTY_ID As String
    Public Property cParentDept As String
    Public Property cParentDeptName As String
    Public Property iDeptLevel As Integer
    Public Property cDeptCode As String
    Public Property cDeptName As String
    Public Property cNodeName As String
    Public Property cUserId As String
    Public Property cUserName As String
    Public Property cCreateBy As String
    Public Property dCreateDate As DateTime
End Class
