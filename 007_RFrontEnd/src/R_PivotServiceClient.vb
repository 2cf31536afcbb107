' Wraps a WCF channel for the pivot template service. Each constructor hands its endpoint
' configuration name, address or binding straight to ClientBase. Each service method forwards its
' arguments unchanged to Channel and returns whatever comes back, so service faults surface as
' exceptions from these calls.
Imports System.ServiceModel

Public Class R_PivotServiceClient
    Inherits ClientBase(Of R_Common.IR_PivotService)
    Implements R_Common.IR_PivotService

    Public Sub New()
        MyBase.New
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

    ''' <summary>
    ''' Builds the client from an explicit binding and address instead of a named endpoint in the
    ''' configuration file.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub

    Public Sub Svc_R_DeletePivotTemplate(ByVal poPivotPar As R_Common.R_PivotPar) Implements R_Common.IR_PivotService.Svc_R_DeletePivotTemplate
        Channel.Svc_R_DeletePivotTemplate(poPivotPar)
    End Sub

    Public Function Svc_R_LoadPivotTemplate(ByVal poPivotPar As R_Common.R_PivotPar) As R_Common.R_PivotPar Implements R_Common.IR_PivotService.Svc_R_LoadPivotTemplate
        Return Channel.Svc_R_LoadPivotTemplate(poPivotPar)
    End Function

    ''' <summary>
    ''' Returns the list exactly as the service sends it, with no filtering or Nothing handling on
    ''' this side.
    ''' </summary>
    Public Function Svc_R_LoadPivotTemplateList(ByVal poPivotPar As R_Common.R_PivotPar) As System.Collections.Generic.List(Of R_Common.R_PivotPar) Implements R_Common.IR_PivotService.Svc_R_LoadPivotTemplateList
        Return Channel.Svc_R_LoadPivotTemplateList(poPivotPar)
    End Function

    ''' <summary>
    ''' pcMode is passed through untouched and is not checked here.
    ''' </summary>
    Public Sub Svc_R_SavePivotTemplate(ByVal poPivotPar As R_Common.R_PivotPar, ByVal pcMode As String) Implements R_Common.IR_PivotService.Svc_R_SavePivotTemplate
        Channel.Svc_R_SavePivotTemplate(poPivotPar, pcMode)
    End Sub

End Class
