Imports System.Runtime.Serialization

''' <summary>
''' The application and company whose activation or licence is checked.
''' </summary>
<DataContract()>
Public Class R_LicenseActivationDTO
    <DataMember()> Public Property CAPPLICATION_ID As String
    <DataMember()> Public Property CCOMPANY_ID As String
End Class
