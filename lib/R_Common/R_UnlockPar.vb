Imports System.Runtime.Serialization

''' <summary>
''' The record to unlock: its table and key value, for the company and user of the caller's
''' R_Context.
''' </summary>
<DataContract()>
Public Class R_UnlockPar
    <DataMember()> Public Property CTABLE_NAME As String
    <DataMember()> Public Property CKEY_VALUE As String
End Class
