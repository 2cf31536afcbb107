' Stand-in for the company's application server: one host program that serves, over WCF
' (BasicHttpBinding) on 127.0.0.1, the services the client parts call. It is not the real server.
Imports System.ServiceModel
Imports System.Configuration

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
        Tuple.Create(GetType(BPM00200StreamingService), GetType(IBPM00200StreamingService), "BPM00200StreamingService.svc", True)
    }

    Public Sub Main()
        Dim lcBaseUrl As String = "http://127.0.0.1:" & ConfigurationManager.AppSettings("R_HostPort") & "/"
        R_StartServices(lcBaseUrl)
        Console.WriteLine("Application server stand-in listening on " & lcBaseUrl)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Opens one ServiceHost per service under the base URL and returns them (Close them to stop).
    ''' </summary>
    Public Function R_StartServices(pcBaseUrl As String) As List(Of ServiceHost)
        Dim loHosts As New List(Of ServiceHost)
        For Each loService In _goServices
            Dim loBinding As New BasicHttpBinding() With {.MaxReceivedMessageSize = Integer.MaxValue}
            If loService.Item4 Then loBinding.TransferMode = TransferMode.Streamed
            Dim loHost As New ServiceHost(loService.Item1, New Uri(pcBaseUrl & loService.Item3))
            loHost.AddServiceEndpoint(loService.Item2, loBinding, "")
            loHost.Open()
            loHosts.Add(loHost)
        Next
        Return loHosts
    End Function

End Module
