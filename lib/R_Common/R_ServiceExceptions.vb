Imports System.Runtime.Serialization

''' <summary>
''' Detail of a WCF fault (FaultException(Of R_ServiceExceptions)): the errors a service collected.
''' </summary>
<DataContract([Namespace]:="http://schemas.datacontract.org/2004/07/R_Common")>
Public Class R_ServiceExceptions
    <DataMember()> Public Property Exceptions As List(Of R_Error)
End Class
