Imports System.ServiceModel

''' <summary>
''' Sends e-mails (service Helper/R_EmailEngineService.svc): the files' chunks first, then the
''' command that composes the mail from them and returns the mail's id.
''' </summary>
<ServiceContract()>
Public Interface IR_EmailEngineService
    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Sub Svc_R_EmailEngineLoadData(ByVal poData As R_EmailEngineDataPar)

    <OperationContract(), FaultContract(GetType(R_ServiceExceptions))>
    Function Svc_R_EmailEngineProcessData(ByVal poData As R_EmailEngineCommandPar) As String
End Interface
