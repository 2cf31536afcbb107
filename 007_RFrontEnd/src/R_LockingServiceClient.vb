Imports System.ServiceModel
Imports R_Common

''' <summary>
''' WCF client proxy for IR_LockingService. Each operation forwards to the channel unchanged, so
''' service faults reach the caller as FaultException.
''' </summary>
Public Class R_LockingServiceClient
    Inherits ClientBase(Of IR_LockingService)
    Implements IR_LockingService

    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub

    Public Function Svc_R_Lock(ByVal poLockPar As R_LockPar) As R_StructureLockResult Implements IR_LockingService.Svc_R_Lock
        Return Channel.Svc_R_Lock(poLockPar)
    End Function

    Public Function Svc_R_Unlock(ByVal poUnlockPar As R_UnlockPar) As R_StructureLockResult Implements IR_LockingService.Svc_R_Unlock
        Return Channel.Svc_R_Unlock(poUnlockPar)
    End Function
End Class
