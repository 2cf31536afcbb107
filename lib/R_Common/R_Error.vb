Imports System.Runtime.Serialization

''' <summary>
''' One error: its number (a resource key or code), its description and optional details.
''' Travels inside R_ServiceExceptions as a WCF data contract.
''' </summary>
<DataContract()>
Public Class R_Error
    <DataMember()> Public Property ErrNo As String
    <DataMember()> Public Property ErrDescp As String
    <DataMember()> Public Property ErrorDetails As New List(Of R_ErrorDetail)

    Public Sub New(ByVal pcErrNo As String, ByVal pcErrDescp As String)
        ErrNo = pcErrNo
        ErrDescp = pcErrDescp
    End Sub
End Class
