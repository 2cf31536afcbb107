''' <summary>
''' A department row of the upload spreadsheet, bulk-loaded into #RAW_DATA column by column.
''' </summary>
Public Class ExcelDTO
    Public Property SequenceNo As Integer
    Public Property ParentDepartment As String
    Public Property DepartmentLevel As Integer
    Public Property DepartmentCode As String
    Public Property DepartmentName As String
    Public Property IsAvailableForEveryone As Boolean
    Public Property IsActive As Boolean
    Public Property InactiveDate As String
End Class
