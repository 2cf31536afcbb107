Imports System.Runtime.Serialization

''' <summary>
''' A tenant document record of the BPM00201 service (data contract). The back end keeps it by CTENANT_ID.
''' </summary>
<DataContract()>
Public Class BPM00201DTO
    <DataMember()> Public Property CTENANT_ID As String
    <DataMember()> Public Property CDOC_NAME As String
End Class
