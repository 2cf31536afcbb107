Imports System.Runtime.Serialization

''' <summary>
''' The e-mail to compose from the uploaded files, sent after all their chunks.
''' </summary>
<DataContract()>
Public Class R_EmailEngineCommandPar
    <DataMember()> Public Property COMPANY_ID As String
    <DataMember()> Public Property USER_ID As String
    <DataMember()> Public Property PROGRAM_ID As String
    <DataMember()> Public Property CSMTP_TYPE_ID As String
    <DataMember()> Public Property Message As R_EmailEngineMessage
    <DataMember()> Public Property Attachments As List(Of R_EmailEngineBackFile)
    <DataMember()> Public Property Embeddeds As List(Of R_EmailEngineBackFile)
End Class
