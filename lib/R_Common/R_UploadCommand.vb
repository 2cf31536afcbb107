Imports System.Runtime.Serialization

''' <summary>
''' Starts the process of an upload: the service rebuilds the uploaded bytes of Key and runs the
''' R_IBatchProcess class named ClassName with them and the caller's parameters.
''' </summary>
<DataContract()>
Public Class R_UploadCommand
    <DataMember()> Public Property Key As R_UploadAndProcessKey
    <DataMember()> Public Property UploadType As eUploadType
    <DataMember()> Public Property ClassName As String
    <DataMember()> Public Property File As R_File
    <DataMember()> Public Property UserParameters As List(Of KeyValuePair(Of String, Object))
End Class
