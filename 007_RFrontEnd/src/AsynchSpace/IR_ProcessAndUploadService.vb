' Declares the WCF service contract for uploading R_UploadData, deleting an upload, processing an
' R_UploadCommand, and reading monitoring results and a list of error status rows keyed by
' R_UploadAndProcessKey. Each synchronous operation declares R_ServiceExceptions as its fault
' type, so a service-side failure reaches the client as a typed fault. Processing is offered both
' as a plain call and as a Begin/End pair that share one operation.
Imports System.ServiceModel

Namespace AsynchSpace
<System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0")>
<ServiceContract(ConfigurationName:="AsynchSpace.IR_ProcessAndUploadService")>
Public Interface IR_ProcessAndUploadService

#Region "Methods"

    <OperationContract()>
    <FaultContract(GetType(R_Common.R_ServiceExceptions))>
    Sub Svc_R_DeleteUpload(poData As R_Common.R_UploadData)

    <OperationContract()>
    <FaultContract(GetType(R_Common.R_ServiceExceptions))>
    Sub Svc_R_UploadData(poData As R_Common.R_UploadData)

    <OperationContract()>
    <FaultContract(GetType(R_Common.R_ServiceExceptions))>
    Function Svc_R_MonitoringProcess(poMonitorParam As R_Common.R_UploadAndProcessKey) As R_Common.R_MonitoringReturn

    <OperationContract()>
    <FaultContract(GetType(R_Common.R_ServiceExceptions))>
    Function Svc_R_GetErrorProcess(poErrorStatusParam As R_Common.R_UploadAndProcessKey) As List(Of R_Common.R_ErrorStatusReturn)

    <OperationContract(Action:="http://tempuri.org/IR_ProcessAndUploadService/Svc_R_ProcessData", ReplyAction:="http://tempuri.org/IR_ProcessAndUploadService/Svc_R_ProcessDataResponse")>
    <FaultContract(GetType(R_Common.R_ServiceExceptions), Action:="http://tempuri.org/IR_ProcessAndUploadService/Svc_R_ProcessDataR_ServiceExceptionsFault", Name:="R_ServiceExceptions", [Namespace]:="http://schemas.datacontract.org/2004/07/R_Common")>
    Sub Svc_R_ProcessData(podata As R_Common.R_UploadCommand)

    ''' <summary>
    ''' Uses the same Action and ReplyAction as Svc_R_ProcessData, so both reach the same service
    ''' operation. The IAsyncResult returned here must be passed to EndSvc_R_ProcessData, which
    ''' completes the call and raises any fault.
    ''' </summary>
    <OperationContract(AsyncPattern:=True, Action:="http://tempuri.org/IR_ProcessAndUploadService/Svc_R_ProcessData", ReplyAction:="http://tempuri.org/IR_ProcessAndUploadService/Svc_R_ProcessDataResponse")>
    Function BeginSvc_R_ProcessData(podata As R_Common.R_UploadCommand, callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult

    Sub EndSvc_R_ProcessData(result As System.IAsyncResult)

#End Region

End Interface

End Namespace
