' Declares a contract for four parameterless read operations that return a raw WCF Message instead
' of typed data. The caller must read each reply body itself. As with any Message, that body can
' be read only once, so it must be buffered with CreateBufferedCopy if more than one consumer
' needs it. Each operation also has a Begin/End pair that shares its Action, so both forms reach
' the same service operation.
Imports System.ServiceModel

Namespace BPM00200StreamingServiceRef
    
    ''' <summary>
    ''' The configuration's endpoint must name this contract string for a proxy of this interface to
    ''' be built.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="BPM00200StreamingServiceRef.IBPM00200StreamingService")>  _
    Public Interface IBPM00200StreamingService
        
        ''' <summary>
        ''' Action and ReplyAction are the bare operation name, not a namespaced URI, so the service
        ''' must use exactly this string for requests to be dispatched. Only the fault action uses
        ''' the longer namespaced form.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="GetTenantList", ReplyAction:="GetTenantList"),  _
         System.ServiceModel.FaultContractAttribute(GetType(R_Common.R_ServiceExceptions), Action:="http://tempuri.org/IBPM00200StreamingService/GetTenantListR_ServiceExceptionsFault", Name:="R_ServiceExceptions", [Namespace]:="http://schemas.datacontract.org/2004/07/R_Common")>  _
        Function GetTenantList() As System.ServiceModel.Channels.Message
        
        ''' <summary>
        ''' This starts GetTenantList without blocking; the IAsyncResult it returns must be passed
        ''' to EndGetTenantList to obtain the Message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="GetTenantList", ReplyAction:="GetTenantList")>  _
        Function BeginGetTenantList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' The square brackets change nothing here because the name is not a keyword, so the method
        ''' is EndGetTenantList.
        ''' </summary>
        Function [EndGetTenantList](ByVal result As System.IAsyncResult) As System.ServiceModel.Channels.Message
        
        ''' <summary>
        ''' This operation has the same shape as GetTenantList: no arguments, a raw Message reply,
        ''' and typed R_ServiceExceptions faults.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="GetTenantPropertyList", ReplyAction:="GetTenantPropertyList"),  _
         System.ServiceModel.FaultContractAttribute(GetType(R_Common.R_ServiceExceptions), Action:="http://tempuri.org/IBPM00200StreamingService/GetTenantPropertyListR_ServiceExceptionsFault", Name:="R_ServiceExceptions", [Namespace]:="http://schemas.datacontract.org/2004/07/R_Common")>  _
        Function GetTenantPropertyList() As System.ServiceModel.Channels.Message
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="GetTenantPropertyList", ReplyAction:="GetTenantPropertyList")>  _
        Function BeginGetTenantPropertyList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function [EndGetTenantPropertyList](ByVal result As System.IAsyncResult) As System.ServiceModel.Channels.Message
        
        ''' <summary>
        ''' The document list also comes back as an unparsed Message, so turning it into objects is
        ''' left to the caller.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="GetTenantDocList", ReplyAction:="GetTenantDocList"),  _
         System.ServiceModel.FaultContractAttribute(GetType(R_Common.R_ServiceExceptions), Action:="http://tempuri.org/IBPM00200StreamingService/GetTenantDocListR_ServiceExceptionsFault", Name:="R_ServiceExceptions", [Namespace]:="http://schemas.datacontract.org/2004/07/R_Common")>  _
        Function GetTenantDocList() As System.ServiceModel.Channels.Message
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="GetTenantDocList", ReplyAction:="GetTenantDocList")>  _
        Function BeginGetTenantDocList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function [EndGetTenantDocList](ByVal result As System.IAsyncResult) As System.ServiceModel.Channels.Message
        
        ''' <summary>
        ''' GetCmbProperty follows the same bare-name Action scheme; changing the Action string on
        ''' either side stops the call from matching.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty"),  _
         System.ServiceModel.FaultContractAttribute(GetType(R_Common.R_ServiceExceptions), Action:="http://tempuri.org/IBPM00200StreamingService/GetCmbPropertyR_ServiceExceptionsFault", Name:="R_ServiceExceptions", [Namespace]:="http://schemas.datacontract.org/2004/07/R_Common")>  _
        Function GetCmbProperty() As System.ServiceModel.Channels.Message
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>  _
        Function BeginGetCmbProperty(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' The returned Message implements IDisposable, so closing it once its body has been read
        ''' releases what it holds.
        ''' </summary>
        Function [EndGetCmbProperty](ByVal result As System.IAsyncResult) As System.ServiceModel.Channels.Message
    End Interface
End Namespace
