''' <summary>
''' An uploaded department row checked against GSM_DEPARTMENT (lExist: already stored; lSelected: to be loaded).
''' </summary>
Public Class GSM00500ExcelDTO
    Public Property CPROPERTY_ID As String
    Public Property cDeptCode As String
    Public Property cDeptName As String
    Public Property cParentDept As String
    Public Property cParentDeptCode As String
    Public Property cParentDeptName As String
    Public Property iDeptLevel As Integer
    Public Property cCenterCode As String
    Public Property cCenterName As String
    Public Property lEveryoneFlag As Boolean
    Public Property lActiveFlag As Boolean
    Public Property cNonActiveDate As String
    Public Property lExist As Boolean
    Public Property lSelected As Boolean
End Class
