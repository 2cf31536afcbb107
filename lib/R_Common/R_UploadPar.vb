''' <summary>
''' A file (FilePath) and/or an object (BigObject) to upload and process with the class ClassName
''' of the application server, for a company and user, with named parameters.
''' </summary>
Public Class R_UploadPar
    Public Property FilePath As String
    Public Property File As R_File
    Public Property BigObject As Object
    Public Property ClassName As String
    Public Property COMPANY_ID As String
    Public Property USER_ID As String
    Public Property UserParameters As New List(Of KeyValuePair(Of String, Object))
End Class
