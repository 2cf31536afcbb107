' Stand-in for the company's application server: replies that close their HTTP connection.
Imports System.Net
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description
Imports System.ServiceModel.Dispatcher

''' <summary>
''' Endpoint behavior that answers every request with "Connection: close", so that no client reuses a connection.
''' Under Mono each service's receive loop holds a thread-pool thread and the pool adds threads slowly, so a request
''' may wait seconds to be read; Mono's HTTP listener closes a kept-alive connection 15 s after its last answer, and a
''' request waiting on it then got no answer (TimeoutException) or a reset. A new connection waits up to 90 s.
''' </summary>
Public Class R_CloseConnectionBehavior
    Implements IEndpointBehavior, IDispatchMessageInspector

    Public Function AfterReceiveRequest(ByRef request As Message, ByVal channel As IClientChannel, ByVal instanceContext As InstanceContext) As Object Implements IDispatchMessageInspector.AfterReceiveRequest
        Return Nothing
    End Function

    Public Sub BeforeSendReply(ByRef reply As Message, ByVal correlationState As Object) Implements IDispatchMessageInspector.BeforeSendReply
        If Not reply.Properties.ContainsKey(HttpResponseMessageProperty.Name) Then
            reply.Properties.Add(HttpResponseMessageProperty.Name, New HttpResponseMessageProperty())
        End If
        CType(reply.Properties(HttpResponseMessageProperty.Name), HttpResponseMessageProperty).Headers(HttpResponseHeader.Connection) = "close"
    End Sub

    Public Sub ApplyDispatchBehavior(ByVal endpoint As ServiceEndpoint, ByVal endpointDispatcher As EndpointDispatcher) Implements IEndpointBehavior.ApplyDispatchBehavior
        endpointDispatcher.DispatchRuntime.MessageInspectors.Add(Me)
    End Sub

    Public Sub AddBindingParameters(ByVal endpoint As ServiceEndpoint, ByVal bindingParameters As BindingParameterCollection) Implements IEndpointBehavior.AddBindingParameters
    End Sub

    Public Sub ApplyClientBehavior(ByVal endpoint As ServiceEndpoint, ByVal clientRuntime As ClientRuntime) Implements IEndpointBehavior.ApplyClientBehavior
    End Sub

    Public Sub Validate(ByVal endpoint As ServiceEndpoint) Implements IEndpointBehavior.Validate
    End Sub
End Class
