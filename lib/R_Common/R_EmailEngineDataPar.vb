Imports System.Runtime.Serialization

''' <summary>
''' One chunk (number SEQ_NO, from 0) of an e-mail file uploaded under Key. Key is a field, so
''' that the caller sets its members in place.
''' </summary>
<DataContract()>
Public Class R_EmailEngineDataPar
    <DataMember()> Public Key As R_EmailEngineKey
    <DataMember()> Public Property SEQ_NO As Integer
    <DataMember()> Public Property DATA As Byte()
End Class
