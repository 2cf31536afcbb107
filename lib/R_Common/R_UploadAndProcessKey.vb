Imports System.Runtime.Serialization

''' <summary>
''' Identifies one upload and its process: company, user and the GUID tying chunks, command and
''' status rows together.
''' </summary>
<DataContract()>
Public Class R_UploadAndProcessKey
    <DataMember()> Public Property KEY_GUID As String
    <DataMember()> Public Property COMPANY_ID As String
    <DataMember()> Public Property USER_ID As String
End Class
