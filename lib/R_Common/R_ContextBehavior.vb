Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description
Imports System.ServiceModel.Dispatcher

''' <summary>
''' Client endpoint behavior that adds the R_Context values to every request as the message header
''' "R_Context". Configured as the element &lt;R_Context /&gt; of an endpoint behavior (see
''' R_ContextBehaviorElement). The request is sent without the caller's SynchronizationContext, which the reply
''' puts back: under Mono the HTTP transport continues on that context, and a WinForms UI thread waiting for the
''' reply then hangs the call now and then until its timeout.
''' </summary>
Public Class R_ContextBehavior
    Implements IEndpointBehavior, IClientMessageInspector

    Public Sub ApplyClientBehavior(ByVal endpoint As ServiceEndpoint, ByVal clientRuntime As ClientRuntime) Implements IEndpointBehavior.ApplyClientBehavior
        clientRuntime.MessageInspectors.Add(Me)
    End Sub

    Public Function BeforeSendRequest(ByRef request As Message, ByVal channel As IClientChannel) As Object Implements IClientMessageInspector.BeforeSendRequest
        Dim loCallerContext As Threading.SynchronizationContext = Threading.SynchronizationContext.Current

        request.Headers.Add(MessageHeader.CreateHeader(R_Context.C_HeaderName, R_Context.C_HeaderNamespace, R_Context._GetAll()))
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        Return loCallerContext
    End Function

    Public Sub AfterReceiveReply(ByRef reply As Message, ByVal correlationState As Object) Implements IClientMessageInspector.AfterReceiveReply
        Threading.SynchronizationContext.SetSynchronizationContext(DirectCast(correlationState, Threading.SynchronizationContext))
    End Sub

    Public Sub AddBindingParameters(ByVal endpoint As ServiceEndpoint, ByVal bindingParameters As BindingParameterCollection) Implements IEndpointBehavior.AddBindingParameters
    End Sub

    Public Sub ApplyDispatchBehavior(ByVal endpoint As ServiceEndpoint, ByVal endpointDispatcher As EndpointDispatcher) Implements IEndpointBehavior.ApplyDispatchBehavior
    End Sub

    Public Sub Validate(ByVal endpoint As ServiceEndpoint) Implements IEndpointBehavior.Validate
    End Sub
End Class
