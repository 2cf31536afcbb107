''' <summary>
''' An object (BigObject, e.g. a list of rows) to process in a batch with the class ClassName of
''' the application server, for a company and user, with named parameters.
''' </summary>
Public Class R_BatchParameter
    Public Property ClassName As String
    Public Property COMPANY_ID As String
    Public Property USER_ID As String
    Public Property BigObject As Object
    Public Property UserParameters As New List(Of KeyValuePair(Of String, Object))
End Class
