Imports System.Runtime.Serialization

''' <summary>
''' An error row of an upload's process: its number (from 1) and text. Asked with the page 0, the
''' one row's SeqNo is the number of error rows.
''' </summary>
<DataContract()>
Public Class R_ErrorStatusReturn
    <DataMember()> Public Property SeqNo As Integer
    <DataMember()> Public Property ErrDescp As String
End Class
