Imports System.ServiceModel

''' <summary>
''' Record locks (service Helper/R_LockingService.svc), held per company by the user of the caller's
''' R_Context. A record locked by another user is refused with that user in LockBy.
''' </summary>
<ServiceContract()>
Public Interface IR_LockingService
    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Function Svc_R_Lock(ByVal poLockPar As R_LockPar) As R_StructureLockResult

    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Function Svc_R_Unlock(ByVal poUnlockPar As R_UnlockPar) As R_StructureLockResult
End Interface
