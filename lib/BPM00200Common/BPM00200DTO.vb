Imports System.Runtime.Serialization

''' <summary>
''' A tenant record of the BPM00200 service (data contract). The back end keeps it by CTENANT_ID.
''' </summary>
<DataContract()>
Public Class BPM00200DTO
    <DataMember()> Public Property CTENANT_ID As String
    <DataMember()> Public Property CTENANT_NAME As String
End Class
