''' <summary>
''' What an R_IBatchProcess class gets: the upload key, the caller's named parameters and the
''' reassembled object (R_Utility.Serialize bytes, read back with R_Utility.Deserialize).
''' </summary>
Public Class R_BatchProcessPar
    Public Property Key As New R_UploadAndProcessKey
    Public Property UserParameters As New List(Of KeyValuePair(Of String, Object))
    Public Property BigObject As Byte()
End Class
