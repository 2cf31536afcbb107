' Creates typed WCF client proxies. R_GetServiceClient picks a basic HTTP binding from named
' configuration according to the service type. It builds the endpoint address from a configured
' base URL plus the service name and creates the client through its binding-and-address
' constructor. It then adds endpoint behaviors from the named behavior configuration.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description

Public Class R_ServiceClientWrapper

#Region " Declarations - Constants "
    Private Const RegularBindingConfigName As String = "RegularBinding"
    Private Const StreamingBindingConfigName As String = "StreamingBinding"
    Private Const EndPointBehaviorConfigName As String = "DefaultEndPointBehavior"
#End Region

    'Mengupdate lebih dari satu url
#Region "Declarations - Set Address"
    Private Shared Function R_GetAddress(ByVal pcServiceName As String, Optional ByVal pcServiceUrl As String = "R_DefaultServiceUrl") As EndpointAddress
        ' The base URL and service name are joined with no separator, so the configured base URL
        ' must end with one.
        Dim loEndpointAddress As New EndpointAddress(R_GlobalVar.R_GetServiceUrl(pcServiceUrl) + pcServiceName.Trim)
        Return loEndpointAddress
    End Function
#End Region

#Region "Declarations - Get Binding Config"
    Private Shared Function R_GetBinding(ByVal peServiceClientType As e_ServiceClientType) As Binding
        Dim loReturnBinding As Binding = Nothing
        ' Any other service type leaves the binding Nothing.
        Select Case peServiceClientType
            Case e_ServiceClientType.RegularService
                ' Each name must match a basicHttpBinding section in the application
                ' configuration, or the constructor throws.
                loReturnBinding = New BasicHttpBinding(RegularBindingConfigName)
            Case e_ServiceClientType.StreamingService
                loReturnBinding = New BasicHttpBinding(StreamingBindingConfigName)
        End Select
        Return loReturnBinding
    End Function
#End Region

#Region "Declarations - Get Client Object"
    Public Shared Function R_GetServiceClient(Of TInterface As Class, TClient As ClientBase(Of TInterface))(ByVal peServiceClientType As e_ServiceClientType, ByVal pcServiceName As String) As TClient
        ' An empty URL key makes the overload below look up the key for each service.
        Return R_GetServiceClient(Of TInterface, TClient)(peServiceClientType, pcServiceName, "")
    End Function

    Public Shared Function R_GetServiceClient(Of TInterface As Class, TClient As ClientBase(Of TInterface))(ByVal peServiceClientType As e_ServiceClientType, ByVal pcServiceName As String, ByVal pcServiceUrl As String) As TClient

        Dim poBind As Binding = R_GetBinding(peServiceClientType)
        Dim lcServiceUrl As String = "R_DefaultServiceUrl"
        Dim loAdd As EndpointAddress = R_GetAddress(pcServiceName, "R_DefaultServiceUrl")
        ' A blank key is resolved from the service name through R_FrontConfig; otherwise the
        ' caller's key is used as given.
        If String.IsNullOrWhiteSpace(pcServiceUrl) Then
            lcServiceUrl = R_FrontConfig.R_GetURLConfigName(pcServiceName)
        Else

            lcServiceUrl = pcServiceUrl
        End If
        loAdd = R_GetAddress(pcServiceName, lcServiceUrl)
        ' Activator picks the TClient constructor taking a binding and an address; a client type
        ' without one fails here at run time.
        Dim lClient As TClient = CType(Activator.CreateInstance(GetType(TClient), poBind, loAdd), TClient)

        Dim loEndpointBehavior As List(Of IEndpointBehavior) = R_Common.R_Utility._GetEndPointBehavior(EndPointBehaviorConfigName)
        For Each loBehavior As IEndpointBehavior In loEndpointBehavior
            ' Contains is checked by type, so a behavior whose type the endpoint already has is
            ' not added again.
            If Not lClient.Endpoint.Behaviors.Contains(loBehavior.[GetType]()) Then
                lClient.Endpoint.Behaviors.Add(loBehavior)
            End If
        Next

        Return lClient
    End Function
#End Region

End Class
