Imports System.Runtime.Serialization

''' <summary>
''' Identifies the uploaded chunks of one e-mail file. A structure, so that a copy taken for one
''' file keeps its GUID when the caller goes on to the next file.
''' </summary>
<DataContract()>
Public Structure R_EmailEngineKey
    <DataMember()> Public Property COMPANY_ID As String
    <DataMember()> Public Property USER_ID As String
    <DataMember()> Public Property KEY_GUID As String
End Structure
