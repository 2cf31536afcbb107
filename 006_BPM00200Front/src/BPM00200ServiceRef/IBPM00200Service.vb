' Declares the client-side contract for a record service built on BPM00200DTO, with three
' operations that fetch, save and delete one entity. Each operation is offered as a blocking call
' and also as a Begin/End pair. A Begin method starts the same wire operation as its synchronous
' twin because both carry the same Action and ReplyAction. The matching End method must later be
' given the IAsyncResult that Begin returned, to collect the reply or rethrow a failure.
Imports System.ServiceModel
Imports BPM00200Common

Namespace BPM00200ServiceRef
    
    ''' <summary>
    ''' ConfigurationName is the contract name that an endpoint entry in the client configuration
    ''' must use for a proxy to find its binding and address.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="BPM00200ServiceRef.IBPM00200Service")>  _
    Public Interface IBPM00200Service
        
        ''' <summary>
        ''' The fault contract lets a server error of type R_ServiceExceptions reach the caller as a
        ''' typed FaultException(Of R_ServiceExceptions) instead of an untyped fault.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_GetRecord", ReplyAction:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_GetRecordResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(R_Common.R_ServiceExceptions), Action:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_GetRecordR_ServiceExceptionsFau"& _ 
            "lt", Name:="R_ServiceExceptions", [Namespace]:="http://schemas.datacontract.org/2004/07/R_Common")>  _
        Function Svc_R_GetRecord(ByVal poEntity As BPM00200DTO) As BPM00200DTO
        
        ''' <summary>
        ''' AsyncPattern marks this as the start half of the asynchronous form. The callback runs
        ''' when the reply arrives, and asyncState comes back through IAsyncResult.AsyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_GetRecord", ReplyAction:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_GetRecordResponse")>  _
        Function BeginSvc_R_GetRecord(ByVal poEntity As BPM00200DTO, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' This method has no attribute because WCF pairs an End method with its Begin method by
        ''' name, so renaming one without the other breaks the contract.
        ''' </summary>
        Function EndSvc_R_GetRecord(ByVal result As System.IAsyncResult) As BPM00200DTO
        
        ''' <summary>
        ''' poCRUDMode travels with the entity, so this one operation serves more than one kind of
        ''' save; the returned DTO is whatever the service sends back after saving.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_Save", ReplyAction:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_SaveResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(R_Common.R_ServiceExceptions), Action:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_SaveR_ServiceExceptionsFault", Name:="R_ServiceExceptions", [Namespace]:="http://schemas.datacontract.org/2004/07/R_Common")>  _
        Function Svc_R_Save(ByVal poEntity As BPM00200DTO, ByVal poCRUDMode As R_Common.eCRUDMode) As BPM00200DTO
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_Save", ReplyAction:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_SaveResponse")>  _
        Function BeginSvc_R_Save(ByVal poEntity As BPM00200DTO, ByVal poCRUDMode As R_Common.eCRUDMode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndSvc_R_Save(ByVal result As System.IAsyncResult) As BPM00200DTO
        
        ''' <summary>
        ''' Delete returns nothing on success, so a failure can only show up as a fault exception.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_Delete", ReplyAction:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_DeleteResponse"),  _
         System.ServiceModel.FaultContractAttribute(GetType(R_Common.R_ServiceExceptions), Action:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_DeleteR_ServiceExceptionsFault", Name:="R_ServiceExceptions", [Namespace]:="http://schemas.datacontract.org/2004/07/R_Common")>  _
        Sub Svc_R_Delete(ByVal poEntity As BPM00200DTO)
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_Delete", ReplyAction:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_DeleteResponse")>  _
        Function BeginSvc_R_Delete(ByVal poEntity As BPM00200DTO, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Even though there is no result, this must still be called to complete the call and to
        ''' observe any fault the service raised.
        ''' </summary>
        Sub EndSvc_R_Delete(ByVal result As System.IAsyncResult)
    End Interface
    
End Namespace
