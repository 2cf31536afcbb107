Imports System.Collections.Concurrent
Imports System.ServiceModel

''' <summary>
''' The session context of a client program (company, user, program, culture, ...), filled by the
''' front end. R_ContextBehavior sends it with every service call in the message header
''' "R_Context"; inside a service operation _GetInternalContext reads the caller's values from that
''' header, elsewhere the values set in this process.
''' </summary>
Public NotInheritable Class R_Context

    Friend Const C_HeaderName As String = "R_Context"
    Friend Const C_HeaderNamespace As String = "http://schemas.datacontract.org/2004/07/R_Common"

    Private Shared ReadOnly _oValues As New ConcurrentDictionary(Of String, Object)

    Private Sub New()
    End Sub

    Public Shared Sub _SetInternalContext(ByVal pcKey As String, ByVal poValue As Object)
        _oValues(pcKey) = poValue
    End Sub

    ''' <summary>
    ''' The value of pcKey (Nothing when it is not set): the caller's inside a service operation,
    ''' this process's otherwise.
    ''' </summary>
    Public Shared Function _GetInternalContext(ByVal pcKey As String) As Object
        Dim loValues As IDictionary(Of String, Object) = _oValues
        Dim loValue As Object = Nothing

        If OperationContext.Current IsNot Nothing Then
            Dim liHeader As Integer = OperationContext.Current.IncomingMessageHeaders.FindHeader(C_HeaderName, C_HeaderNamespace)
            loValues = If(liHeader < 0, New Dictionary(Of String, Object), OperationContext.Current.IncomingMessageHeaders.GetHeader(Of Dictionary(Of String, Object))(liHeader))
        End If
        loValues.TryGetValue(pcKey, loValue)
        Return loValue
    End Function

    ''' <summary>A copy of this process's values, for the message header.</summary>
    Friend Shared Function _GetAll() As Dictionary(Of String, Object)
        Return _oValues.ToDictionary(Function(x) x.Key, Function(x) x.Value)
    End Function

End Class
