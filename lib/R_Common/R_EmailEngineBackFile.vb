Imports System.Runtime.Serialization

''' <summary>
''' An attachment or embedded file of an e-mail command: the key of its uploaded chunks, its id
''' (the content id of an embedded image), name and extension (with its dot).
''' </summary>
<DataContract()>
Public Class R_EmailEngineBackFile
    <DataMember()> Public Property Key As R_EmailEngineKey
    <DataMember()> Public Property FileId As String
    <DataMember()> Public Property FileName As String
    <DataMember()> Public Property FileExtension As String
End Class
