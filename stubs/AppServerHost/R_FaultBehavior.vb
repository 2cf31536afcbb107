' Stand-in for the company's application server: how its services report errors, as a fault whose detail is
' R_ServiceExceptions (the errors of an R_Exception, or the message of any other exception).
Imports System.Collections.ObjectModel
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description
Imports System.ServiceModel.Dispatcher
Imports R_Common

''' <summary>
''' Service behavior that turns an exception thrown by an operation into FaultException(Of
''' R_ServiceExceptions) under the operation's fault action; faults thrown as such pass unchanged.
''' </summary>
Public Class R_FaultBehavior
    Implements IServiceBehavior, IErrorHandler

    Public Sub ProvideFault(ByVal [error] As Exception, ByVal version As MessageVersion, ByRef fault As Message) Implements IErrorHandler.ProvideFault
        If TypeOf [error] Is FaultException Then
            Return
        End If
        Dim loEx As New R_Exception
        loEx.Add([error])
        Dim loFault As New FaultException(Of R_ServiceExceptions)(New R_ServiceExceptions With {.Exceptions = loEx.ErrorList}, loEx.Message)
        fault = Message.CreateMessage(version, loFault.CreateMessageFault(), OperationContext.Current.IncomingMessageHeaders.Action & "R_ServiceExceptionsFault")
    End Sub

    Public Function HandleError(ByVal [error] As Exception) As Boolean Implements IErrorHandler.HandleError
        Return True
    End Function

    Public Sub ApplyDispatchBehavior(ByVal serviceDescription As ServiceDescription, ByVal serviceHostBase As ServiceHostBase) Implements IServiceBehavior.ApplyDispatchBehavior
        For Each loDispatcher As ChannelDispatcher In serviceHostBase.ChannelDispatchers
            loDispatcher.ErrorHandlers.Add(Me)
        Next
    End Sub

    Public Sub AddBindingParameters(ByVal serviceDescription As ServiceDescription, ByVal serviceHostBase As ServiceHostBase, ByVal endpoints As Collection(Of ServiceEndpoint), ByVal bindingParameters As BindingParameterCollection) Implements IServiceBehavior.AddBindingParameters
    End Sub

    Public Sub Validate(ByVal serviceDescription As ServiceDescription, ByVal serviceHostBase As ServiceHostBase) Implements IServiceBehavior.Validate
    End Sub
End Class
