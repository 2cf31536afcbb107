Imports System.Runtime.Serialization

''' <summary>
''' One chunk (number SEQ_NO, from 0) of an upload, sent under the upload's key.
''' </summary>
<DataContract()>
Public Class R_UploadData
    <DataMember()> Public Property Key As New R_UploadAndProcessKey
    <DataMember()> Public Property SEQ_NO As Integer
    <DataMember()> Public Property DATA As Byte()
End Class
