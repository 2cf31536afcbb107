''' <summary>
''' A row of the department list, and (cCode, cDesc) of the center combo.
''' </summary>
Public Class GSM00500StreamingDTO
    Public Property CPROPERTY_ID As String
    Public Property cDeptCode As String
    Public Property cDeptName As String
    Public Property lEveryoneFlag As Boolean
    Public Property lActiveFlag As Boolean
    Public Property cNonActiveDate As String
    Public Property cUpdateBy As String
    Public Property dUpdateDate As DateTime
    Public Property cCreateBy As String
    Public Property dCreateDate As DateTime
    Public Property cNodeName As String
    Public Property cCode As String
    Public Property cDesc As String
End Class
