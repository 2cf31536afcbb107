Imports System.Runtime.Serialization

''' <summary>
''' The record to lock: its table and key value. The lock is taken for the company and user of the
''' caller's R_Context.
''' </summary>
<DataContract()>
Public Class R_LockPar
    <DataMember()> Public Property CTABLE_NAME As String
    <DataMember()> Public Property CKEY_VALUE As String
End Class
