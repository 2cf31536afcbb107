' Calls the license activation WCF service from the front end. Each shared method in
' R_LicenseActivationClient copies an application id and a company id into an
' R_LicenseActivationDTO and sends it through a client obtained from R_ServiceClientWrapper. Any
' fault is collected into an R_Exception, which is thrown once the call has finished.
' R_LicenseActivationServiceClient is the typed proxy, and it hands each operation to the channel
' that ClientBase builds.
Imports R_Common
Imports System.ServiceModel

Public Class R_LicenseActivationClient
    ''' <summary>
    ''' Relative service path that both methods pass to the wrapper.
    ''' </summary>
    Const C_ServiceName As String = "Helper/R_LicenseActivationService.svc"

    Public Shared Function R_CheckActivation(ByVal pcApplicationId As String, ByVal pcCompanyId As String) As R_LicenseActivationResult
        Dim loEx As New R_Exception
        ' The client is obtained outside the Try, so an exception raised here propagates directly
        ' instead of being collected into loEx.
        Dim loClient As R_LicenseActivationServiceClient = R_ServiceClientWrapper.R_GetServiceClient(Of IR_LicenseActivationService, R_LicenseActivationServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)
        Dim loParam As New R_LicenseActivationDTO
        Dim loResult As R_LicenseActivationResult = Nothing

        Try
            loParam.CAPPLICATION_ID = pcApplicationId
            loParam.CCOMPANY_ID = pcCompanyId

            loResult = loClient.Svc_R_CheckActivation(loParam)
        Catch ex As System.ServiceModel.FaultException(Of R_ServiceExceptions)
            ' FaultException(Of R_ServiceExceptions) derives from FaultException, so it must be
            ' caught first. Its server-side exception list is copied item by item into ErrorList.
            loEx.ErrorList.AddRange(ex.Detail.Exceptions)
        Catch ex As System.ServiceModel.FaultException
            loEx.Add(ex)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Throws only if something was collected; otherwise loResult holds the service reply.
        loEx.ThrowExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' Follows the same steps as R_CheckActivation but calls the Svc_R_CheckLicense operation.
    ''' </summary>
    Public Shared Function R_CheckLicense(ByVal pcApplicationId As String, ByVal pcCompanyId As String) As R_LicenseActivationResult
        Dim loEx As New R_Exception
        Dim loClient As R_LicenseActivationServiceClient = R_ServiceClientWrapper.R_GetServiceClient(Of IR_LicenseActivationService, R_LicenseActivationServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)
        Dim loParam As New R_LicenseActivationDTO
        Dim loResult As R_LicenseActivationResult = Nothing

        Try
            loParam.CAPPLICATION_ID = pcApplicationId
            loParam.CCOMPANY_ID = pcCompanyId

            loResult = loClient.Svc_R_CheckLicense(loParam)
        Catch ex As System.ServiceModel.FaultException(Of R_ServiceExceptions)
            loEx.ErrorList.AddRange(ex.Detail.Exceptions)
        Catch ex As System.ServiceModel.FaultException
            loEx.Add(ex)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return loResult
    End Function
End Class

''' <summary>
''' The constructors only pass their arguments to ClientBase, which picks the binding and endpoint.
''' </summary>
Public Class R_LicenseActivationServiceClient
    Inherits System.ServiceModel.ClientBase(Of R_Common.IR_LicenseActivationService)
    Implements R_Common.IR_LicenseActivationService

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub

    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub

    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub

    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub

    Public Function Svc_R_CheckActivation(ByVal poParameter As R_Common.R_LicenseActivationDTO) As R_Common.R_LicenseActivationResult Implements R_Common.IR_LicenseActivationService.Svc_R_CheckActivation

        ' Channel is created by ClientBase from the endpoint chosen at construction.
        Return Me.Channel.Svc_R_CheckActivation(poParameter)

    End Function

    Public Function Svc_R_CheckLicense(ByVal poParameter As R_Common.R_LicenseActivationDTO) As R_Common.R_LicenseActivationResult Implements R_Common.IR_LicenseActivationService.Svc_R_CheckLicense

        Return Me.Channel.Svc_R_CheckLicense(poParameter)

    End Function

End Class
