''' <summary>
''' A department of a property (GSM_DEPARTMENT), with its parent's name and its tree node text.
''' </summary>
Public Class GSM00500DTO
    Public Property CPROPERTY_ID As String
    Public Property cCompanyId As String
    Public Property cUserId As String
    Public Property cDeptCode As String
    Public Property cDeptName As String
    Public Property cParentDept As String
    Public Property cParentDeptName As String
    Public Property iDeptLevel As Integer
    Public Property cCenterCode As String
    Public Property lEveryoneFlag As Boolean
    Public Property lActiveFlag As Boolean
    Public Property cNonActiveDate As String
    Public Property cNodeName As String
    Public Property cCreateBy As String
    Public Property dCreateDate As DateTime
    Public Property cUpdateBy As String
    Public Property dUpdateDate As DateTime
End Class
