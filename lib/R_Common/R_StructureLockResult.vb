Imports System.Runtime.Serialization

''' <summary>
''' The locking service's answer: whether the lock or unlock was done and, when not, the user who
''' holds the record and a message.
''' </summary>
<DataContract()>
Public Class R_StructureLockResult
    <DataMember()> Public Property IsSuccess As Boolean
    <DataMember()> Public Property LockBy As String
    <DataMember()> Public Property Message As String
End Class
