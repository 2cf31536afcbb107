' Stand-in for the BPM00200 back end of the application server: the BPM00200 / BPM00201 record services and the
' BPM00200 streaming service, with the action names and fault contracts of 006's client contracts. Entities are
' kept in memory by CTENANT_ID.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.Collections.Concurrent
Imports BPM00200Common
Imports R_Common

<ServiceContract(Name:="IBPM00200Service", [Namespace]:="http://tempuri.org/")>
Public Interface IBPM00200Service
    <OperationContract(Action:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_GetRecord", ReplyAction:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_GetRecordResponse"),
     FaultContract(GetType(R_ServiceExceptions), Action:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_GetRecordR_ServiceExceptionsFault", Name:="R_ServiceExceptions", [Namespace]:="http://schemas.datacontract.org/2004/07/R_Common")>
    Function Svc_R_GetRecord(poEntity As BPM00200DTO) As BPM00200DTO
    <OperationContract(Action:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_Save", ReplyAction:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_SaveResponse"),
     FaultContract(GetType(R_ServiceExceptions), Action:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_SaveR_ServiceExceptionsFault", Name:="R_ServiceExceptions", [Namespace]:="http://schemas.datacontract.org/2004/07/R_Common")>
    Function Svc_R_Save(poEntity As BPM00200DTO, poCRUDMode As eCRUDMode) As BPM00200DTO
    <OperationContract(Action:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_Delete", ReplyAction:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_DeleteResponse"),
     FaultContract(GetType(R_ServiceExceptions), Action:="http://tempuri.org/R_IServicebaseOf_BPM00200DTO/Svc_R_DeleteR_ServiceExceptionsFault", Name:="R_ServiceExceptions", [Namespace]:="http://schemas.datacontract.org/2004/07/R_Common")>
    Sub Svc_R_Delete(poEntity As BPM00200DTO)
End Interface

<ServiceContract(Name:="IBPM00201Service", [Namespace]:="http://tempuri.org/")>
Public Interface IBPM00201Service
    <OperationContract(Action:="http://tempuri.org/R_IServicebaseOf_BPM00201DTO/Svc_R_GetRecord", ReplyAction:="http://tempuri.org/R_IServicebaseOf_BPM00201DTO/Svc_R_GetRecordResponse"),
     FaultContract(GetType(R_ServiceExceptions), Action:="http://tempuri.org/R_IServicebaseOf_BPM00201DTO/Svc_R_GetRecordR_ServiceExceptionsFault", Name:="R_ServiceExceptions", [Namespace]:="http://schemas.datacontract.org/2004/07/R_Common")>
    Function Svc_R_GetRecord(poEntity As BPM00201DTO) As BPM00201DTO
    <OperationContract(Action:="http://tempuri.org/R_IServicebaseOf_BPM00201DTO/Svc_R_Save", ReplyAction:="http://tempuri.org/R_IServicebaseOf_BPM00201DTO/Svc_R_SaveResponse"),
     FaultContract(GetType(R_ServiceExceptions), Action:="http://tempuri.org/R_IServicebaseOf_BPM00201DTO/Svc_R_SaveR_ServiceExceptionsFault", Name:="R_ServiceExceptions", [Namespace]:="http://schemas.datacontract.org/2004/07/R_Common")>
    Function Svc_R_Save(poEntity As BPM00201DTO, poCRUDMode As eCRUDMode) As BPM00201DTO
    <OperationContract(Action:="http://tempuri.org/R_IServicebaseOf_BPM00201DTO/Svc_R_Delete", ReplyAction:="http://tempuri.org/R_IServicebaseOf_BPM00201DTO/Svc_R_DeleteResponse"),
     FaultContract(GetType(R_ServiceExceptions), Action:="http://tempuri.org/R_IServicebaseOf_BPM00201DTO/Svc_R_DeleteR_ServiceExceptionsFault", Name:="R_ServiceExceptions", [Namespace]:="http://schemas.datacontract.org/2004/07/R_Common")>
    Sub Svc_R_Delete(poEntity As BPM00201DTO)
End Interface

<ServiceContract(Name:="IBPM00200StreamingService", [Namespace]:="http://tempuri.org/")>
Public Interface IBPM00200StreamingService
    <OperationContract(Action:="GetTenantList", ReplyAction:="GetTenantList")>
    Function GetTenantList() As Message
    <OperationContract(Action:="GetTenantPropertyList", ReplyAction:="GetTenantPropertyList")>
    Function GetTenantPropertyList() As Message
    <OperationContract(Action:="GetTenantDocList", ReplyAction:="GetTenantDocList")>
    Function GetTenantDocList() As Message
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    Function GetCmbProperty() As Message
End Interface

''' <summary>
''' The kept entities of both record services, and the get / save / delete rules they share.
''' </summary>
Public Class BPM00200Store(Of T)
    Public Shared ReadOnly Items As New ConcurrentDictionary(Of String, T)

    Public Shared Function R_Get(pcKey As String) As T
        Dim loEntity As T = Nothing
        If pcKey Is Nothing OrElse Not Items.TryGetValue(pcKey, loEntity) Then R_NotFound(pcKey)
        Return loEntity
    End Function

    Public Shared Sub R_Delete(pcKey As String)
        Dim loEntity As T = Nothing
        If pcKey Is Nothing OrElse Not Items.TryRemove(pcKey, loEntity) Then R_NotFound(pcKey)
    End Sub

    Private Shared Sub R_NotFound(pcKey As String)
        Dim loError As New R_Error("NOTFOUND", "Record " & pcKey & " not found")
        Dim loFault As New R_ServiceExceptions With {.Exceptions = New List(Of R_Error) From {loError}}
        Throw New FaultException(Of R_ServiceExceptions)(loFault, loError.ErrDescp)
    End Sub
End Class

Public Class BPM00200Service
    Implements IBPM00200Service

    Public Function Svc_R_GetRecord(poEntity As BPM00200DTO) As BPM00200DTO Implements IBPM00200Service.Svc_R_GetRecord
        Return BPM00200Store(Of BPM00200DTO).R_Get(poEntity.CTENANT_ID)
    End Function

    Public Function Svc_R_Save(poEntity As BPM00200DTO, poCRUDMode As eCRUDMode) As BPM00200DTO Implements IBPM00200Service.Svc_R_Save
        BPM00200Store(Of BPM00200DTO).Items(poEntity.CTENANT_ID) = poEntity
        Return poEntity
    End Function

    Public Sub Svc_R_Delete(poEntity As BPM00200DTO) Implements IBPM00200Service.Svc_R_Delete
        BPM00200Store(Of BPM00200DTO).R_Delete(poEntity.CTENANT_ID)
    End Sub
End Class

Public Class BPM00201Service
    Implements IBPM00201Service

    Public Function Svc_R_GetRecord(poEntity As BPM00201DTO) As BPM00201DTO Implements IBPM00201Service.Svc_R_GetRecord
        Return BPM00200Store(Of BPM00201DTO).R_Get(poEntity.CTENANT_ID)
    End Function

    Public Function Svc_R_Save(poEntity As BPM00201DTO, poCRUDMode As eCRUDMode) As BPM00201DTO Implements IBPM00201Service.Svc_R_Save
        BPM00200Store(Of BPM00201DTO).Items(poEntity.CTENANT_ID) = poEntity
        Return poEntity
    End Function

    Public Sub Svc_R_Delete(poEntity As BPM00201DTO) Implements IBPM00201Service.Svc_R_Delete
        BPM00200Store(Of BPM00201DTO).R_Delete(poEntity.CTENANT_ID)
    End Sub
End Class

''' <summary>
''' Each list is the kept entities, written as a List of the DTO into the body of a streamed reply.
''' </summary>
Public Class BPM00200StreamingService
    Implements IBPM00200StreamingService

    Private Shared Function R_Reply(Of T)(pcAction As String) As Message
        Dim loVersion = OperationContext.Current.IncomingMessageVersion
        Return Message.CreateMessage(loVersion, pcAction, BPM00200Store(Of T).Items.Values.ToList())
    End Function

    Public Function GetTenantList() As Message Implements IBPM00200StreamingService.GetTenantList
        Return R_Reply(Of BPM00200DTO)("GetTenantList")
    End Function

    Public Function GetTenantPropertyList() As Message Implements IBPM00200StreamingService.GetTenantPropertyList
        Return R_Reply(Of BPM00201DTO)("GetTenantPropertyList")
    End Function

    Public Function GetTenantDocList() As Message Implements IBPM00200StreamingService.GetTenantDocList
        Return R_Reply(Of BPM00201DTO)("GetTenantDocList")
    End Function

    Public Function GetCmbProperty() As Message Implements IBPM00200StreamingService.GetCmbProperty
        Return R_Reply(Of BPM00200DTO)("GetCmbProperty")
    End Function
End Class
