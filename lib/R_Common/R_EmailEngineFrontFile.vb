''' <summary>
''' A file of an e-mail on the client: its path, id, name and extension (with its dot).
''' </summary>
Public Class R_EmailEngineFrontFile
    Public Property FilePath As String
    Public Property FileId As String
    Public Property FileName As String
    Public Property FileExtension As String
End Class
