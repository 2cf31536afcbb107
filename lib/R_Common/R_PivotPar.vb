Imports System.Runtime.Serialization

''' <summary>
''' A pivot layout template of a program: its key (company, owner user, program, template id), who
''' saved it, whether other users see it (broadcast) and the saved layout.
''' </summary>
<DataContract()>
Public Class R_PivotPar
    <DataMember()> Public Property CCOMPANY_ID As String
    <DataMember()> Public Property CUSER_ID As String
    <DataMember()> Public Property CPROGRAM_ID As String
    <DataMember()> Public Property CTEMPLATE_ID As String
    <DataMember()> Public Property CBY As String
    <DataMember()> Public Property LTEMPLATE_BROADCAST As Boolean
    <DataMember()> Public Property OTEMPLATE_DATA As Byte()
End Class
