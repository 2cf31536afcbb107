' A WCF client proxy for the process-and-upload service, built on ClientBase. Every operation is
' forwarded to the channel that ClientBase opens. The process operation can also be called in two
' other ways: through the Begin/End pair, or through the event-based Svc_R_ProcessDataAsync. The
' event-based call passes three private delegates to InvokeAsync: one unpacks the argument and
' begins the call, one ends it, and one raises Svc_R_ProcessDataCompleted.
#Region " Imports "

Imports R_Common

#End Region

''' <summary>
''' The class implements the same contract interface it proxies, so it can stand wherever that
''' interface is expected.
''' </summary>
Public Class R_ProcessAndUploadServiceClient
    Inherits System.ServiceModel.ClientBase(Of R_FrontEnd.AsynchSpace.IR_ProcessAndUploadService)
    Implements R_FrontEnd.AsynchSpace.IR_ProcessAndUploadService

    ''' <summary>
    ''' Takes the endpoint for this contract from the application configuration.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub

    ''' <summary>
    ''' The given address replaces the one in the named configuration entry.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub

    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub

    ''' <summary>
    ''' Binding and address come entirely from code, with no configuration lookup.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub

    ''' <summary>
    ''' Blocks until the service replies, as do the other plain calls below.
    ''' </summary>
    Public Sub Svc_R_DeleteUpload(ByVal poData As R_Common.R_UploadData) Implements R_FrontEnd.AsynchSpace.IR_ProcessAndUploadService.Svc_R_DeleteUpload
        MyBase.Channel.Svc_R_DeleteUpload(poData)
    End Sub

    Public Sub Svc_R_UploadData(ByVal poData As R_Common.R_UploadData) Implements R_FrontEnd.AsynchSpace.IR_ProcessAndUploadService.Svc_R_UploadData
        MyBase.Channel.Svc_R_UploadData(poData)
    End Sub

    Public Sub Svc_R_ProcessData(ByVal podata As R_Common.R_UploadCommand) Implements R_FrontEnd.AsynchSpace.IR_ProcessAndUploadService.Svc_R_ProcessData
        MyBase.Channel.Svc_R_ProcessData(podata)
    End Sub

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Function BeginSvc_R_ProcessData(ByVal podata As R_Common.R_UploadCommand, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements R_FrontEnd.AsynchSpace.IR_ProcessAndUploadService.BeginSvc_R_ProcessData
        ' The callback and state pass straight through, so the callback receives the same
        ' asyncState the caller supplied.
        Return MyBase.Channel.BeginSvc_R_ProcessData(podata, callback, asyncState)
    End Function

    ''' <summary>
    ''' A ProtocolException from the end call is rethrown, so callers and the completed event
    ''' see that run as failed. Any other exception goes back to the caller as well.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub EndSvc_R_ProcessData(ByVal result As System.IAsyncResult) Implements R_FrontEnd.AsynchSpace.IR_ProcessAndUploadService.EndSvc_R_ProcessData
        ' The ProtocolException catch stays above the general one and rethrows it with its
        ' original stack trace.
        Try
            MyBase.Channel.EndSvc_R_ProcessData(result)
        Catch ex As System.ServiceModel.ProtocolException
            Throw
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Function OnBeginSvc_R_ProcessData(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The array holds only the argument placed at index 0 by Svc_R_ProcessDataAsync, and the
        ' cast assumes that type.
        Dim podata As R_Common.R_UploadCommand = CType(inValues(0), R_Common.R_UploadCommand)
        Return Me.BeginSvc_R_ProcessData(podata, callback, asyncState)
    End Function

    Private Function OnEndSvc_R_ProcessData(ByVal result As System.IAsyncResult) As Object()
        Me.EndSvc_R_ProcessData(result)
        ' The operation returns nothing, so there are no result values to pass on to the completed
        ' event.
        Return Nothing
    End Function

    Private Sub OnSvc_R_ProcessDataCompleted(ByVal state As Object)
        ' Svc_R_ProcessDataCompletedEvent is the backing field Visual Basic creates for the event;
        ' with no handlers attached, nothing is raised.
        If (Not (Me.Svc_R_ProcessDataCompletedEvent) Is Nothing) Then
            Dim e As System.ServiceModel.ClientBase(Of R_FrontEnd.AsynchSpace.IR_ProcessAndUploadService).InvokeAsyncCompletedEventArgs = CType(state, System.ServiceModel.ClientBase(Of R_FrontEnd.AsynchSpace.IR_ProcessAndUploadService).InvokeAsyncCompletedEventArgs)
            ' Only the error, cancellation flag and user state are copied, because this operation
            ' has no results.
            RaiseEvent Svc_R_ProcessDataCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState))
        End If
    End Sub

    Public Overloads Sub Svc_R_ProcessDataAsync(ByVal podata As R_Common.R_UploadCommand)
        ' With no user state, handlers cannot tell overlapping calls apart by UserState.
        Me.Svc_R_ProcessDataAsync(podata, Nothing)
    End Sub

    Public Overloads Sub Svc_R_ProcessDataAsync(ByVal podata As R_Common.R_UploadCommand, ByVal userState As Object)
        ' InvokeAsync runs the completion delegate through the synchronization context captured
        ' here, so in a UI application the event arrives on the UI thread.
        MyBase.InvokeAsync(AddressOf Me.OnBeginSvc_R_ProcessData, New Object() {podata}, AddressOf Me.OnEndSvc_R_ProcessData, AddressOf Me.OnSvc_R_ProcessDataCompleted, userState)
    End Sub

    Public Event Svc_R_ProcessDataCompleted As System.EventHandler(Of System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' Takes the same key type as Svc_R_MonitoringProcess, so one key value can be used for both
    ''' calls.
    ''' </summary>
    Public Function Svc_R_GetErrorProcess(poErrorStatusParam As R_Common.R_UploadAndProcessKey) As System.Collections.Generic.List(Of R_Common.R_ErrorStatusReturn) Implements R_FrontEnd.AsynchSpace.IR_ProcessAndUploadService.Svc_R_GetErrorProcess
        Return MyBase.Channel.Svc_R_GetErrorProcess(poErrorStatusParam)
    End Function

    Public Function Svc_R_MonitoringProcess(ByVal poMonitorParam As R_Common.R_UploadAndProcessKey) As R_Common.R_MonitoringReturn Implements R_FrontEnd.AsynchSpace.IR_ProcessAndUploadService.Svc_R_MonitoringProcess
        Return MyBase.Channel.Svc_R_MonitoringProcess(poMonitorParam)
    End Function

End Class
