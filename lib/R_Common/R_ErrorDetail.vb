Imports System.Runtime.Serialization

''' <summary>
''' A detail line of an R_Error, with its own number and description.
''' </summary>
<DataContract()>
Public Class R_ErrorDetail
    <DataMember()> Public Property ErrNo As String
    <DataMember()> Public Property ErrDescp As String

    Public Sub New(ByVal pcErrNo As String, ByVal pcErrDescp As String)
        ErrNo = pcErrNo
        ErrDescp = pcErrDescp
    End Sub
End Class
