Imports System.Runtime.Serialization

''' <summary>
''' The answer of a granted activation or licence check; a refusal comes as a fault
''' (FaultException(Of R_ServiceExceptions)) instead.
''' </summary>
<DataContract()>
Public Class R_LicenseActivationResult
End Class
