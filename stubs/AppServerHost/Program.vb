' Stand-in for the company's application server: one host program that serves, over WCF
' (BasicHttpBinding) on 127.0.0.1, the services the client parts call. It is not the real server.
Imports System.ServiceModel
Imports System.Configuration
Imports R_Common

''' <summary>
''' Starts every stand-in service under http://127.0.0.1:&lt;R_HostPort&gt;/ and keeps them open.
''' </summary>
Public Module Program

    ''' <summary>
    ''' The services of the host: implementation type, contract type, address below the base URL, streamed or not.
    ''' </summary>
    Private ReadOnly _goServices As New List(Of Tuple(Of Type, Type, String, Boolean)) From {
        Tuple.Create(GetType(BPM00200Service), GetType(IBPM00200Service), "BPM00200Service.svc", False),
        Tuple.Create(GetType(BPM00201Service), GetType(IBPM00201Service), "BPM00201Service.svc", False),
        Tuple.Create(GetType(BPM00200StreamingService), GetType(IBPM00200StreamingService), "BPM00200StreamingService.svc", True),
        Tuple.Create(GetType(R_SecurityPolicyService), GetType(IR_SecurityPolicyService), "Helper/R_SecurityPolicyService.svc", False),
        Tuple.Create(GetType(R_LockingService), GetType(IR_LockingService), "Helper/R_LockingService.svc", False),
        Tuple.Create(GetType(R_LicenseActivationService), GetType(IR_LicenseActivationService), "Helper/R_LicenseActivationService.svc", False),
        Tuple.Create(GetType(R_EmailEngineService), GetType(IR_EmailEngineService), "Helper/R_EmailEngineService.svc", False),
        Tuple.Create(GetType(R_PivotService), GetType(IR_PivotService), "Helper/R_PivotService.svc", False),
        Tuple.Create(GetType(R_ProcessAndUploadService), GetType(IR_ProcessAndUploadService), "Helper/R_ProcessAndUploadService.svc", False)
    }

    ''' <summary>
    ''' Starts the host in its own folder, so that the relative paths of its configuration (the database file)
    ''' resolve there.
    ''' </summary>
    Public Sub Main()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim lcBaseUrl As String = "http://127.0.0.1:" & ConfigurationManager.AppSettings("R_HostPort") & "/"
        R_StartServices(lcBaseUrl)
        Console.WriteLine("Application server stand-in listening on " & lcBaseUrl)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Opens one ServiceHost per service under the base URL and returns them (Close them to stop). An exception
    ''' of an operation reaches the client as FaultException(Of R_ServiceExceptions) (R_FaultBehavior).
    ''' </summary>
    Public Function R_StartServices(pcBaseUrl As String) As List(Of ServiceHost)
        Dim loHosts As New List(Of ServiceHost)
        For Each loService In _goServices
            Dim loBinding As New BasicHttpBinding() With {.MaxReceivedMessageSize = Integer.MaxValue}
            If loService.Item4 Then loBinding.TransferMode = TransferMode.Streamed
            Dim loHost As New ServiceHost(loService.Item1, New Uri(pcBaseUrl & loService.Item3))
            loHost.AddServiceEndpoint(loService.Item2, loBinding, "").Behaviors.Add(New R_CloseConnectionBehavior())
            loHost.Description.Behaviors.Add(New R_FaultBehavior())
            loHost.Open()
            loHosts.Add(loHost)
        Next
        Return loHosts
    End Function

End Module
