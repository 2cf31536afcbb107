Imports System.ServiceModel
Imports System.Threading
Imports BPM00200Common
Imports BPM00200Front.BPM00200ServiceRef
Imports BPM00200Front.BPM00201ServiceRef
Imports BPM00200Front.BPM00200StreamingServiceRef
Imports R_Common
Imports Xunit

''' <summary>
''' Starts the application server stand-in in this process, on the port of the config, for the client tests.
''' </summary>
Public Class HostFixture
    Implements IDisposable

    Private ReadOnly _oHosts As List(Of ServiceHost) =
        AppServerHost.Program.R_StartServices("http://127.0.0.1:" & System.Configuration.ConfigurationManager.AppSettings("R_HostPort") & "/")

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes every host that the start call returned, once the last test of the class has
        ' finished.
        _oHosts.ForEach(Sub(loHost) loHost.Close())
    End Sub
End Class

''' <summary>
''' Each test works under its own tenant (T1, T2 or T3), and CTENANT_ID is the record key, so no
''' test reads rows that another one wrote.
''' </summary>
Public Class BPM00200ClientTests
    Implements IClassFixture(Of HostFixture)

    <Fact>
    Public Sub BPM00201Client_SaveGetDelete_AndFaultAfterDelete()
        ' "BPM00201Service" names a client endpoint in the test config.
        Dim loClient As New BPM00201ServiceClient("BPM00201Service")
        Dim loSaved = loClient.Svc_R_Save(New BPM00201DTO With {.CTENANT_ID = "T1", .CDOC_NAME = "Lease"}, eCRUDMode.AddMode)
        Assert.Equal("Lease", loSaved.CDOC_NAME)
        ' The edit targets the row added just before under the same tenant T1, and the read-back
        ' checks that the name changed.
        loClient.Svc_R_Save(New BPM00201DTO With {.CTENANT_ID = "T1", .CDOC_NAME = "Lease 2"}, eCRUDMode.EditMode)
        Assert.Equal("Lease 2", loClient.Svc_R_GetRecord(New BPM00201DTO With {.CTENANT_ID = "T1"}).CDOC_NAME)

        loClient.Svc_R_Delete(New BPM00201DTO With {.CTENANT_ID = "T1"})
        ' Once the row is gone, a read fails as a typed SOAP fault whose detail carries the
        ' server's errors. Exactly one error is expected, with ErrNo NOTFOUND.
        Dim loFault = Assert.Throws(Of FaultException(Of R_ServiceExceptions))(
            Sub() loClient.Svc_R_GetRecord(New BPM00201DTO With {.CTENANT_ID = "T1"}))
        Assert.Equal("NOTFOUND", loFault.Detail.Exceptions.Single().ErrNo)
        ' Deleting a row that no longer exists also faults instead of passing silently.
        Assert.Throws(Of FaultException(Of R_ServiceExceptions))(Sub() loClient.Svc_R_Delete(New BPM00201DTO With {.CTENANT_ID = "T1"}))
        loClient.Close()
    End Sub

    <Fact>
    Public Sub BPM00201Client_AsyncCallsRaiseCompleted()
        Dim loClient As New BPM00201ServiceClient("BPM00201Service")
        ' One auto-reset event serves all three handlers. Each WaitOne consumes one Set, so every
        ' async call is awaited, for up to ten seconds, before the next one starts.
        Dim loDone As New AutoResetEvent(False)
        Dim loSaveArgs As Svc_R_SaveCompletedEventArgs = Nothing
        Dim loGetArgs As Svc_R_GetRecordCompletedEventArgs = Nothing
        Dim loDeleteArgs As ComponentModel.AsyncCompletedEventArgs = Nothing
        AddHandler loClient.Svc_R_SaveCompleted, Sub(s, e)
                                                    loSaveArgs = e
                                                    loDone.Set()
                                                End Sub
        AddHandler loClient.Svc_R_GetRecordCompleted, Sub(s, e)
                                                    loGetArgs = e
                                                    loDone.Set()
                                                End Sub
        AddHandler loClient.Svc_R_DeleteCompleted, Sub(s, e)
                                                    loDeleteArgs = e
                                                    loDone.Set()
                                                End Sub

        loClient.Svc_R_SaveAsync(New BPM00201DTO With {.CTENANT_ID = "T2", .CDOC_NAME = "Permit"}, eCRUDMode.AddMode)
        Assert.True(loDone.WaitOne(10000))
        Assert.Equal("Permit", loSaveArgs.Result.CDOC_NAME)
        loClient.Svc_R_GetRecordAsync(New BPM00201DTO With {.CTENANT_ID = "T2"})
        Assert.True(loDone.WaitOne(10000))
        Assert.Equal("Permit", loGetArgs.Result.CDOC_NAME)
        loClient.Svc_R_DeleteAsync(New BPM00201DTO With {.CTENANT_ID = "T2"})
        Assert.True(loDone.WaitOne(10000))
        Assert.Null(loDeleteArgs.Error)
        ' On the async path a fault is not thrown. It arrives in the Error property of the
        ' completed event's arguments, which this second GetRecord completion writes over the
        ' earlier ones.
        loClient.Svc_R_GetRecordAsync(New BPM00201DTO With {.CTENANT_ID = "T2"})
        Assert.True(loDone.WaitOne(10000))
        Assert.IsType(Of FaultException(Of R_ServiceExceptions))(loGetArgs.Error)
    End Sub

    <Fact>
    Public Sub BPM00200Service_ThroughChannel_AndStreamedTenantList()
        ' Calls the service contract through a plain channel on its configured endpoint instead of
        ' through a generated client.
        Dim loFactory As New ChannelFactory(Of IBPM00200Service)("BPM00200Service")
        Dim loChannel = loFactory.CreateChannel()
        loChannel.Svc_R_Save(New BPM00200DTO With {.CTENANT_ID = "T3", .CTENANT_NAME = "Tenant Three"}, eCRUDMode.AddMode)
        Assert.Equal("Tenant Three", loChannel.Svc_R_GetRecord(New BPM00200DTO With {.CTENANT_ID = "T3"}).CTENANT_NAME)

        Dim loStreaming = New ChannelFactory(Of IBPM00200StreamingService)("BPM00200StreamingService").CreateChannel()
        ' GetTenantList returns a message whose body is read once into a list of tenant records,
        ' so the list is requested again for the final check.
        Dim loTenants = loStreaming.GetTenantList().GetBody(Of List(Of BPM00200DTO))()
        Assert.Contains(loTenants, Function(loTenant) loTenant.CTENANT_NAME = "Tenant Three")
        loChannel.Svc_R_Delete(New BPM00200DTO With {.CTENANT_ID = "T3"})
        ' The list should be empty once T3 is deleted, because no other test here saves through
        ' BPM00200Service.
        Assert.Empty(loStreaming.GetTenantList().GetBody(Of List(Of BPM00200DTO))())
    End Sub
End Class
