''' <summary>
''' Parameters that name one transaction by property, code and reference, plus a user and a read
''' flag.
''' </summary>
Public Class UpdateReadTransactionPar
    Public Property CPROPERTY_ID As String
    Public Property CTRANSACTION_CODE As String
    Public Property CREFERENCE_NO As String
    Public Property LREAD As Boolean
    Public Property CUSER_ID As String
End Class
